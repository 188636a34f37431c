/*
 * Keeps a generic set of distinct, non-null elements in a dictionary that maps each element to
 * itself, so membership tests and removals are key lookups. Adds, removals and the bulk versions
 * all funnel through the same dictionary, and enumeration, copying, text output, equality and
 * hashing all walk its keys. A nested wrapper built by ReadOnly forwards reads to another set and
 * turns every change request into a do-nothing call.
 */
using System;
using System.Xml.Serialization;
using System.Text;
using System.Collections;
using System.Collections.Generic;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Generic
{
    /// <summary>
    /// Simple HashSet class for storing 1 instance of an object
    /// </summary>
    [Serializable]
	public class HashSet<T> : ISet<T>
	{
        /// <summary>
        /// Only the keys matter; each value is the same object as its key. Dictionary keys cannot
        /// be null, which is why every single-element method rejects null first.
        /// </summary>
        private Dictionary<T,T> _hashtable = new Dictionary<T,T>();

        public HashSet() {}

        /// <summary>
        /// create an unmodifiable HashSet that delegates all read access to the input set
        /// </summary>
        /// <remarks>
        /// Though this method takes a generic ISet, it is not a real "deep" read only, 
        /// since trying to cast the return value to ISet or IModifiableSet will work.
        /// </remarks>
        public static ISet<T> ReadOnly(ISet<T> set)
        {
            // The wrapper keeps a reference to the given set rather than a copy, so later changes
            // made through the original set show through the wrapper.
            return new ReadOnlyHashSet<T>(set);
        }

        /// <summary>
        /// create the HashSet from a collection
        /// </summary>
        public HashSet(ICollection<T> original)
        {
            NullArgumentException.Check("original", original);
            // Elements go in one by one through Add, so duplicates in the source collapse to one
            // entry and a null element throws partway through, leaving the earlier elements
            // already added.
            AddAll(original);
        }

        #region IModifiableSet Members

        [XmlIgnore]
        public int Count
        {
            get { return _hashtable.Count; }
        }

        [XmlIgnore]
        public bool IsEmpty
        {
            get {return _hashtable.Count==0;}
        }

        [XmlIgnore]
        public bool IsReadOnly
		{
			get {return false;}
		}

		public void Add(T obj)
		{
            if (obj == null) { throw new System.ArgumentNullException("obj"); }

            // The guard keeps the first stored instance when an equal element is added again; the
            // set is unchanged and no exception is raised.
            if (!_hashtable.ContainsKey(obj))
            {
                _hashtable[obj] = obj;
            }
		}

        public void AddAll(ICollection<T> collection)
        {
            if (collection == null) { throw new System.ArgumentNullException("collection"); }

            foreach (T el in collection)
            {
                Add(el);
            }
        }

        public void Clear()
        {
            _hashtable.Clear();
        }

        public bool Contains(T obj)
        {
            if (obj == null) { throw new System.ArgumentNullException("obj"); }

            return _hashtable.ContainsKey(obj);
        }

        public bool ContainsAll(ICollection<T> collection)
        {
            if (collection == null) { throw new System.ArgumentNullException("collection"); }

            // An empty collection never enters the loop, so the result stays true; the loop stops
            // at the first element not found.
            bool result = true;
            foreach (T obj in collection)
            {
                if (!Contains(obj))
                {
                    result = false;
                    break;
                }
            }
            return result;
        }

        public bool Remove(T obj)
        {
            if (obj == null) { throw new System.ArgumentNullException("obj"); }

            // The presence check comes before removal so the caller learns whether anything was
            // removed, since the result of the dictionary's own Remove is not used.
            bool result = _hashtable.ContainsKey(obj);
            _hashtable.Remove(obj);
            return result;
        }

        public bool RemoveAll(ICollection<T> collection)
        {
            if (collection == null) { throw new System.ArgumentNullException("collection"); }

            // True if at least one element of the collection was present and removed; elements not
            // in the set are skipped.
            bool result = false;
            foreach (T obj in collection)
            {
                if (Remove(obj)) { result = true; }
            }
            return result;
        }

        #endregion

        #region ICollection Members

        public void CopyTo(T[] array, int index)
        {
            if (array == null) { throw new System.ArgumentNullException("array"); }
            if (index < 0) { throw new System.ArgumentOutOfRangeException("index"); }
            if (index >= array.Length) throw new System.ArgumentException("index (" + index + ") must be less than the length of the array (" + array.Length + ")", "index");
            // For example, with an array of length 5, index 3 and a set of 3 elements, only 2
            // slots remain, so this throws before anything is written.
            if (array.Length - index < Count) throw new System.ArgumentException("Not enough room in the array (" + (array.Length - index) + " spaces) to add the set (" + Count + " elements)");
            if (array.Rank > 1) throw new System.ArgumentException("array must have only 1 dimension but has " + array.Rank + " dimensions", "array");

            foreach (T obj in this)
            {
                // The index advances after each write, so elements fill consecutive slots from the
                // starting index in the dictionary's key order.
                array.SetValue(obj, index++);
            }
        }

        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public IEnumerator<T> GetEnumerator()
        {
            // Enumerating the keys yields each element once; changing the set during enumeration
            // makes the dictionary's enumerator throw.
            return _hashtable.Keys.GetEnumerator();
        }

        #endregion

        #region Object Methods 

        public override string ToString()
        {
            StringBuilder result = new StringBuilder();
            result.Append("HashSet:[");
            // This flag becomes true once an item has been written, so a comma goes before every
            // item but the first.
            bool elementInserted = false;
            foreach(T obj in _hashtable.Keys)
            {
                if (elementInserted) { result.Append(","); }
                result.Append(obj);
                elementInserted = true;
            }
            result.Append("]");
            return result.ToString();
        }

        public override bool Equals(Object obj)
        {
            if (obj == this) { return true; }
            // Only another HashSet<T> can be equal; any other ISet<T> with the same elements
            // compares false.
            if (!(obj is HashSet<T>)) { return false; }

            HashSet<T> otherSet = (HashSet<T>)obj;
            // Because neither set holds duplicates, equal counts plus this set containing every
            // element of the other means both hold the same elements, e.g. {a,b} and {b,a}.
            if (otherSet.Count != this.Count) return false;

            return this.ContainsAll(otherSet);
        }        

        public override int GetHashCode()
        {
            // Starts from 17 and folds each element into the running value through
            // EqualsHelper.HashCode, so sets that compare equal share the same elements.
            int result = 17;
            foreach(T obj in this)
            {
                EqualsHelper.HashCode(obj, ref result);
            }

            return result;
        }
        #endregion
        
        private class ReadOnlyHashSet<T1> : ISet<T1>
        {
            private ISet<T1> _set;

            public ReadOnlyHashSet(ISet<T1> setToWrap) 
            {
                LansaRio.Common.Util.Error.ArgumentHelper.CheckNotNull("setToWrap", setToWrap);
                _set = setToWrap;
            }

            #region IModifiableSet Members

            public bool IsEmpty
            {
                get {return _set.IsEmpty;}
            }

            public int Count
            {
                get { return _set.Count;}
            }

            public IEnumerator<T1> GetEnumerator()
            {
                return _set.GetEnumerator();
            }

            /// <summary>
            /// Add, AddAll and Clear have empty bodies, so calls through the wrapper leave the
            /// wrapped set untouched.
            /// </summary>
            public void Add(T1 obj)
            {
            }

            public void AddAll(ICollection<T1> collection)
            {
            }

            public void Clear()
            {
            }

            public bool Contains(T1 obj)
            {
                return _set.Contains(obj);
            }

            public bool ContainsAll(ICollection<T1> collection)
            {
                return _set.ContainsAll(collection);
            }

            public bool Remove(T1 obj)
            {
                // Both removal methods report that nothing was removed and never touch the wrapped
                // set.
                return false;
            }

            public bool RemoveAll(ICollection<T1> collection)
            {
                return false;
            }
            #endregion

            #region ICollection Members

            public void CopyTo(T1[] array, int index)
            {
                _set.CopyTo(array, index);
            }
            #endregion

            #region Object Members

            public override string ToString()
            {
                return _set.ToString();
            }

            public override bool Equals(object obj)
            {
                // Equality and hashing are passed straight to the wrapped set, so the wrapper
                // compares and hashes as that set does.
                return _set.Equals(obj);
            }

            public override int GetHashCode()
            {
                return _set.GetHashCode();
            }
            #endregion

            #region IMutableModel Members

            [XmlIgnore]
            public bool IsReadOnly
            {
                get {return true;}
            }

            #endregion

            #region IEnumerable Members

            IEnumerator IEnumerable.GetEnumerator()
            {
                return _set.GetEnumerator();
            }

            #endregion
        }

    }
}
