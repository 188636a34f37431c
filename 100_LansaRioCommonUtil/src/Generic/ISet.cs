using System.Collections.Generic;

namespace LansaRio.Common.Util.Generic
{
	/// <summary>
	/// A collection with no duplicates, with whole-collection operations; the generic form of
	/// LansaRio.Common.Util.ISet.
	/// </summary>
	public interface ISet<T> : ICollection<T>
	{
		/// <summary>true if the set is empty</summary>
		bool IsEmpty { get; }

		/// <summary>Adds every element of the collection.</summary>
		void AddAll(ICollection<T> collection);

		/// <summary>true if every element of the collection is in the set.</summary>
		bool ContainsAll(ICollection<T> collection);

		/// <summary>Removes every element of the collection; true if one was removed.</summary>
		bool RemoveAll(ICollection<T> collection);
	}
}
