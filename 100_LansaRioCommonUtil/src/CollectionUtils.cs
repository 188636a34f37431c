using System;
using System.Collections;
using System.Collections.Generic;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// Equality of collections by their elements, as EqualsHelper uses it.
	/// </summary>
	public static class CollectionUtils
	{
		/// <summary>A shared read-only empty list.</summary>
		public static readonly IList EMPTY_LIST = ArrayList.ReadOnly(new ArrayList());

		/// <summary>Same count and equal elements in enumeration order.</summary>
		public static bool Equals(ICollection collection1, ICollection collection2)
		{
			if (collection1 == collection2) return true;
			if (collection1 == null || collection2 == null) return false;
			if (collection1.Count != collection2.Count) return false;

			IEnumerator e2 = collection2.GetEnumerator();
			foreach (object element1 in collection1)
			{
				if (!e2.MoveNext() || !EqualsHelper.Equals(element1, e2.Current)) return false;
			}
			return true;
		}

		/// <summary>Same keys, each with an equal value.</summary>
		public static bool Equals(IDictionary dictionary1, IDictionary dictionary2)
		{
			if (dictionary1 == dictionary2) return true;
			if (dictionary1 == null || dictionary2 == null) return false;
			if (dictionary1.Count != dictionary2.Count) return false;

			foreach (DictionaryEntry entry in dictionary1)
			{
				if (!dictionary2.Contains(entry.Key) || !EqualsHelper.Equals(entry.Value, dictionary2[entry.Key])) return false;
			}
			return true;
		}

		/// <summary>Same elements, in whatever order.</summary>
		public static bool Equals(ISet set1, ISet set2)
		{
			if (set1 == set2) return true;
			if (set1 == null || set2 == null) return false;
			return set1.Count == set2.Count && set1.ContainsAll(set2);
		}

		/// <summary>Same count and equal elements in enumeration order.</summary>
		public static bool EqualsGenerics<T>(ICollection<T> collection1, ICollection<T> collection2)
		{
			if (ReferenceEquals(collection1, collection2)) return true;
			if (collection1 == null || collection2 == null) return false;
			if (collection1.Count != collection2.Count) return false;

			using (IEnumerator<T> e2 = collection2.GetEnumerator())
			{
				foreach (T element1 in collection1)
				{
					if (!e2.MoveNext() || !EqualsHelper.Equals(element1, e2.Current)) return false;
				}
			}
			return true;
		}
	}
}
