using System.Collections;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// A Hashtable that has no duplicate keys of any value.
	/// </summary>
	public class NoDuplicateHashtable : Hashtable
	{
		/// <summary>
		/// Create an empty Hashtable.
		/// </summary>
		public NoDuplicateHashtable()
		{
		}

		/// <summary>
		/// Instantiate from a dictionary.
		/// </summary>
		/// <param name="dictionary">The dictionary to set up this instance from.</param>
		public NoDuplicateHashtable(IDictionary dictionary)
		{
			foreach (object key in dictionary.Keys)
			{
				this.Add(key, dictionary[key]);
			}
		}
		
		/// <summary>
		/// Prevent duplicate value map when we use the indexer
		/// <example>ht["key"] = some_value;</example> will always use the method below
		/// while <example>ht.Add[some_key, some_value;</example> will use the Hashtable.Add
		/// method as usual.
		/// </summary>
		public override object this[object key]
		{
			get
			{
				return base[key];
			}

			set
			{
				this.Add(key, value);
			}
		}
	}
}
