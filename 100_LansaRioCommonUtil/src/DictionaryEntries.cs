using System;
using System.Collections;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// Shows a dictionary as a collection of DictionaryEntry items, so that XmlSerializer can write
	/// and read it (e.g. as an [XmlArray] property). Entries added go straight into the
	/// dictionary.
	/// </summary>
	public class DictionaryEntries : ICollection
	{
		private readonly IDictionary _dictionary;
		private readonly ArrayList _entries = new ArrayList();

		public DictionaryEntries() : this(new Hashtable())
		{
		}

		public DictionaryEntries(IDictionary dictionary)
		{
			_dictionary = dictionary;
			foreach (DictionaryEntry entry in dictionary)
			{
				_entries.Add(entry);
			}
		}

		public IDictionary Dictionary
		{
			get { return _dictionary; }
		}

		public DictionaryEntry this[int index]
		{
			get { return (DictionaryEntry)_entries[index]; }
		}

		public void Add(DictionaryEntry entry)
		{
			_dictionary[entry.Key] = entry.Value;
			_entries.Add(entry);
		}

		public int Count
		{
			get { return _entries.Count; }
		}

		public bool IsSynchronized
		{
			get { return false; }
		}

		public object SyncRoot
		{
			get { return _entries.SyncRoot; }
		}

		public void CopyTo(Array array, int index)
		{
			_entries.CopyTo(array, index);
		}

		public IEnumerator GetEnumerator()
		{
			return _entries.GetEnumerator();
		}
	}
}
