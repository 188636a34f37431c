using System.Collections;
using System.ComponentModel;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// Implements a collection with no duplicates... a set.
	/// </summary>
	public interface ISet : ICollection, IEnumerable
	{
		/// <summary>
		/// true if set is read-only, else false
		/// </summary>
		bool IsReadOnly
		{
			// HashSet.ReadOnly views return true here; writes to them are ignored without an
			// error.
			get;
		}
		
		/// <summary>
		/// true if the set is empty
		/// </summary>
		bool IsEmpty
		{
			get;
		}

		/// <summary>
		/// Add an object to the set
		/// </summary>
		/// <param name="obj">the object to add to the set</param>
		/// <returns>true if the object was added, else false if the object is already in the set</returns>
		bool Add(object obj);

		/// <summary>
		/// Add all of the elements of a collection to this set
		/// </summary>
		/// <param name="collection">a collection of objects to be aded to this set</param>
		/// <returns>true if at least one of the elements was added</returns>
		bool AddAll(ICollection collection);

		/// <summary>
		/// Remove all the items from the set
		/// </summary>
		void Clear();

		/// <summary>
		/// Check for the existence of an item within the set. Note that two
		/// references to the same object always compare as equal. Two references
		/// to two different objects do not compare as equal
		/// </summary>
		/// <param name="obj">the object to look for in the set</param>
		/// <returns>true if the object exists</returns>
		bool Contains(object obj);

		/// <summary>
		/// Check for the existence of all elements of a collection. Note that
		/// references only equate as equal if they refer to the same object.
		/// So two references (with different identities) to two separate
		/// but identical objects will not equate as equal
		/// </summary>
		/// <param name="collection">the collection to test the set's contents against</param>
		/// <returns>true if all the elements in the collection exist in the set</returns>
		bool ContainsAll(ICollection collection);

		/// <summary>
		/// Removes a single reference from this set. The reference must be exactly the same
		/// object- no match will occur if an identical (but not the same) object is passed
		/// in.
		/// </summary>
		/// <param name="obj">the element to remove</param>
		/// <returns>true if the element was found and removed</returns>
		bool Remove(object obj);

		/// <summary>
		/// Removes from this set all of its elements that are contained in the
		/// specified collection (optional operation).
		/// </summary>
		/// <param name="collection">the elements to remove from this set</param>
		/// <returns>the collection of elements to remove from the set</returns>
		bool RemoveAll(ICollection collection);

		/// <summary>
		/// Tests this set against another for equality... two sets are equal if and only if
		/// they contain the same references
		/// </summary>
		/// <param name="obj">the object to compare to</param>
		/// <returns>true if the object is a set which contains identical contents</returns>
		bool Equals(object obj);

		/// <summary>
		/// Note that this method exists only as a workaround for the MS Serializer, which
		/// insists on an interface which has a default accessor defined before it
		/// can be XML serialised.
		/// </summary>
		/// <param name="index">the index to find</param>
		/// <returns>the item at the given index</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		object this[int index]{get;}
	}
}
