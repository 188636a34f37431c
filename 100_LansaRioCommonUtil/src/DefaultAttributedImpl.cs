/*
 * Keeps named attribute values in one Hashtable, and every accessor and query works on it. Set and
 * remove return the value they replaced, or null if the key was absent. The indexer goes through
 * GetAttribute and SetAttribute and drops the old value.
 */
using System;
using System.Collections;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// IAttributed over a Hashtable: named attribute values; setting one returns the value it
	/// replaced.
	/// </summary>
	public class DefaultAttributedImpl : IAttributed
	{
		private readonly Hashtable _attributes = new Hashtable();

		public object GetAttribute(string key)
		{
			return _attributes[key];
		}

		public object SetAttribute(string key, object value)
		{
			// The old value is read before the write, so it can be returned. A missing key reads
			// as null, so a new key and a key that held null look the same here.
			object old = _attributes[key];
			_attributes[key] = value;
			return old;
		}

		public object this[string key]
		{
			get { return GetAttribute(key); }
			set { SetAttribute(key, value); }
		}

		public bool HasAttribute(string key)
		{
			return _attributes.ContainsKey(key);
		}

		public bool HasAttributeValue(object value)
		{
			return _attributes.ContainsValue(value);
		}

		public object RemoveAttribute(string key)
		{
			// Removing an absent key changes nothing and returns null.
			object old = _attributes[key];
			_attributes.Remove(key);
			return old;
		}

		public ICollection AttributeKeys
		{
			get { return _attributes.Keys; }
		}

		public ICollection AttributeValues
		{
			get { return _attributes.Values; }
		}

		public int NumAttributes
		{
			get { return _attributes.Count; }
		}
	}
}
