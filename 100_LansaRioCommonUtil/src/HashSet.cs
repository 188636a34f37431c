using System;
using System.Collections;
using System.Text;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util
{
	/// <summary>
	///	A set of objects.
	/// </summary>
	[Serializable]
	public class HashSet : AbstractSet
	{
        /// <summary>
        /// Creates a read-only view of the given Set. Any attempts to modify the
        /// returned Set are ignored, while all read operations are passed through
        /// to the specified Set.
        /// </summary>
        /// <param name="set">the Set to wrap as read-only</param>
        /// <returns>a read-only view of the given Set</returns>
        public static ISet ReadOnly(ISet set)
        {
            // The set is wrapped, not copied, so later changes to it show through the view.
            return new ReadOnlyHashSet(set);
        }

        /// <summary>
        /// This class is a read-only wrapper for another set. Only the read methods are
        /// supported in this class- all changes attempted to the set are ignored and
        /// report that nothing was changed. This can be useful, for example,
        /// in passing a set to a client component which will not inadvertently
        /// or promiscuously change the set's contents.
        /// </summary>
        class ReadOnlyHashSet : HashSet
        {
            private ISet _set;

            /// <summary>
            /// Only the read methods are supported by this class- all attempts
            /// to change the set are ignored.
            /// </summary>
            /// <param name="setToWrap">the set to wrap</param>
            public ReadOnlyHashSet(ISet setToWrap)
            {
                ArgumentHelper.CheckNotNull("setToWrap",setToWrap);

                _set = setToWrap;
            }

            [System.Xml.Serialization.XmlIgnore]
            public override int Count
            {
                get{return _set.Count;}
            }

            [System.Xml.Serialization.XmlIgnore]
            public override object SyncRoot
            {
                get{return (_set.SyncRoot);}
            }

            [System.Xml.Serialization.XmlIgnore]
            public override bool IsSynchronized
            {
                get{return (_set.IsSynchronized);}
            }

            public override bool Add(object obj)
            {
                
                return (false);
            }

            public override bool AddAll(ICollection collection)
            {
                return (false);
            }
    
            public override void Clear()
            {
            }

            public override bool Contains(object obj)
            {
                return (_set.Contains(obj));
            }

            public override bool ContainsAll(ICollection collection)
            {
                return (_set.ContainsAll(collection));
            }

            public override bool Remove(object obj)
            {
                return (false);
            }

            public override bool RemoveAll(ICollection collection)
            {
                return (false);
            }

            public override void CopyTo(Array array, int index)
            {
                _set.CopyTo(array, index);
            }
            
            public override IEnumerator GetEnumerator()
            {
                return (_set.GetEnumerator());
            }
            
            public override string ToString()
            {
                return (_set.ToString());
            }
            
            public override bool Equals(object obj)
            {
                // Equality and hash both pass through to the wrapped set, so a view equals its
                // source, and a view compared with itself depends on the wrapped set.
                return (_set.Equals(obj));
            }
            
            public override int GetHashCode()
            {
                return (_set.GetHashCode());
            }
            /// <summary>
            /// true if read only, else false
            /// </summary>
            [System.Xml.Serialization.XmlIgnore]
            public override bool IsReadOnly
            {
                get{return (true);}
            }
        }
		public HashSet()
		{
		}

		/// <summary>
		/// Clone the given set
		/// </summary>
		/// <param name="original">The set to clone</param>
		public HashSet(ICollection original)
		{
			NullArgumentException.Check("original",original);
			// A null element in the source makes Add throw partway through, leaving the set partly
			// filled.
			AddAll(original);
		}

		/// <summary>
		/// Initialise the set to a given size
		/// </summary>
		/// <param name="size">the size to initialise the set to</param>
		public HashSet(int size)
		{
			// The size is only the starting capacity; the set still begins empty.
			_hashtable = new Hashtable(size);
		}

		/// <summary>
		/// the number of items currently in the set
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public override int Count
		{
			get {return _hashtable.Count;}
		}
		
		/// <summary>
		/// Add an object to the set
		/// </summary>
		/// <param name="obj">the object to add to the set</param>
		/// <returns>true if the object was added, else false if the object is already in the set</returns>
		public override bool Add(object obj)
		{
			// Null elements are refused, so the set never holds null.
			if (obj==null)
			{
				throw new ArgumentNullException("obj");
			}
			
			bool added = false;
			
			// Membership follows the element's Equals and GetHashCode through Hashtable. Two equal
			// strings count as one element even if they are separate objects.
			if (!_hashtable.ContainsKey(obj))
			{
				// adding twice simply replaces the existing value. Therefore two
				// attempts to add "a" and "a" (two identities) will result in the
				// set containing {"a"} only.
				_hashtable[obj] = obj;

				added = true;
			}

			return added;
		}

		/// <summary>
		/// Add all of the elements of a collection to this set
		/// </summary>
		/// <param name="collection">a collection of objects to be aded to this set</param>
		/// <returns>true if at least one of the elements was added</returns>
		public override bool AddAll(ICollection collection)
		{
			if ( collection == null )
			{
				throw new ArgumentNullException( "collection" );
			}

			bool changed = false;

			foreach (object obj in collection)
			{
				if (Add(obj))
				{
					changed = true;
				}
			}
			
			return changed;
		}

		/// <summary>
		/// Remove all the items from the set
		/// </summary>
		public override void Clear()
		{
			_hashtable.Clear();
		}

		/// <summary>
		/// Check for the existence of an item within the set. Note that two
		/// references to the same object always compare as equal. Two references
		/// to two different objects do not compare as equal
		/// </summary>
		/// <param name="obj">the object to look for in the set</param>
		/// <returns>true if the object exists</returns>
		public override bool Contains(object obj)
		{
			if (obj==null)
			{
				throw new ArgumentNullException("obj");
			}
			
			return _hashtable.ContainsKey(obj);
		}

		/// <summary>
		/// Check for the existence of all elements of a collection. Note that
		/// references only equate as equal if they refer to the same object.
		/// So two references (with different identities) to two separate
		/// but identical objects will not equate as equal
		/// </summary>
		/// <param name="collection">the collection to test the set's contents against</param>
		/// <returns>true if all the elements in the collection exist in the set</returns>
		public override bool ContainsAll(ICollection collection)
		{
			if ( collection == null )
			{
				throw new ArgumentNullException( "collection" );
			}

			bool containsAll = true;
			
			foreach (object obj in collection)
			{
				if ( !Contains(obj) )
				{
					containsAll = false;
					break;
				}
			}

			return containsAll;
		}

		/// <summary>
		/// Removes a single reference from this set. The reference must be exactly the same
		/// object- no match will occur if an identical (but not the same) object is passed
		/// in.
		/// </summary>
		/// <param name="obj">the element to remove</param>
		/// <returns>true if the element was found and removed</returns>
		public override bool Remove(object obj)
		{
			if (obj==null)
			{
				throw new ArgumentNullException("obj");
			}
			
			// The result is read before Remove, because Hashtable.Remove gives no sign of whether
			// the key was there.
			bool removed = _hashtable.ContainsKey(obj);
			_hashtable.Remove(obj);
			return removed;
		}

		/// <summary>
		/// Removes from this set all of its elements that are contained in the
		/// specified collection (optional operation).
		/// </summary>
		/// <param name="collection">the elements to remove from this set</param>
		/// <returns>the collection of elements to remove from the set</returns>
		public override bool RemoveAll(ICollection collection)
		{
			if ( collection == null )
			{
				throw new ArgumentNullException( "collection" );
			}

			bool removed = false;
			
			foreach (object obj in collection)
			{
				if ( Remove(obj) )
				{
					removed = true;
				}
			}

			return removed;
		}

		/// <summary>
		/// Copy the contents of the set to the given array. Note that objects
		/// are not cloned itno the array- only the original references are copied.
		/// </summary>
		/// <param name="array">the array to copy the contents of the set into</param>
		/// <param name="index">the starting position to copy to</param>
		public override void CopyTo( Array array, int index )
		{
			if ( array == null )
			{
				throw new ArgumentNullException( "array" );
			}

			if ( index < 0 )
			{
				throw new ArgumentOutOfRangeException( "index" );
			}

			// An empty set still cannot be copied into an empty array or at index == Length, since
			// this check comes before the capacity check.
			if ( index >= array.Length )
			{
				throw new ArgumentException(
					"index (" + index +
					") must be less than the length of the array (" + array.Length +
					")",
					"index" );
			}

			if ( (array.Length - index) < this.Count ) 
			{
				throw new ArgumentException(
					"Not enough room in the array (" + (array.Length - index) +
					" spaces) to add the set (" + this.Count +
					" elements)");
			}
			
			// The rank check comes after the length checks, so a multi-dimensional array may fail
			// on size first with a different message.
			if ( array.Rank != 1 ) 
			{
				throw new ArgumentException(
                    "array must have only 1 dimension but has " + array.Rank +
                    " dimensions",
					"array" );
			}

			foreach (object obj in this)
			{
				array.SetValue( obj, index++ );
			}
		}

		/// <summary>
		/// Fetch the enumerator for the set. Items are returned in an indeterminate
		/// order!
		/// </summary>
		/// <returns>the enumerator</returns>
		public override IEnumerator GetEnumerator()
		{
			return _hashtable.Keys.GetEnumerator();
		}

		/// <summary>
		/// Set to a string...
		/// </summary>
		/// <returns>string version of the set</returns>
		public override string ToString()
		{
			StringBuilder builder = new StringBuilder();
			
			builder.Append("HashSet:[");

			bool elementInserted = false;

			foreach (object element in _hashtable.Keys)
			{
				if (elementInserted)
				{
					builder.Append(",");
				}
				
				builder.Append(element);

				elementInserted = true;
			}

			builder.Append("]");

			return builder.ToString();
		}
		
		/// <summary>
		/// The syncronization object
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public override object SyncRoot
		{
			get{return _hashtable.SyncRoot;}
		}
		/// <summary>
		/// The field initializer runs before every constructor, so the size constructor replaces a
		/// table that was already built.
		/// </summary>
		private Hashtable _hashtable = new Hashtable();
	}
}
