using System;
using System.Collections;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// Ordered dictionary implementation.
	/// </summary>
	/// <remarks>
	/// The iteration order is the order in which the object have been added.
	/// Calls to <c>IDictionary.Add(object, object)</c> append to the dictionary.
	/// Calls to <c>this[object]</c> with a pre-existing key will not affect the iteration order.
	/// </remarks>
	[Serializable]
	public class LinkedDictionary : IDictionary
	{
		/// <summary>
		/// Values live in the hashtable; the circular list of KeyLinks holds only the keys, in
		/// insertion order, so both must change together.
		/// </summary>
		private Hashtable _hashtable;
		/// <summary>
		/// Sentinel node with a null key; an empty dictionary is the sentinel pointing to itself,
		/// so insertion and removal need no null checks.
		/// </summary>
		private KeyLink _headerKeyLink;
		/// <summary>
		/// Bumped on every mutation so that open enumerators can detect changes and throw from
		/// MoveNext.
		/// </summary>
		private int _version;

		/// <summary>
		/// Initialises a new instance of the <c>LinkedDictionary</c> class with the default initial capacity.
		/// </summary>
		public LinkedDictionary()
		{
			_hashtable = new Hashtable();
			
			initialiseKeyLinks();
		}

		/// <summary>
		/// Initialises a new instance of the <c>LinkedDictionary</c> class with the specified initial
		/// capacity.
		/// </summary>
		/// <param name="capacity">The initial capacity of the dictionary.</param>
		public LinkedDictionary(int capacity)
		{
			_hashtable = new Hashtable(capacity);

			initialiseKeyLinks();
		}

		/// <summary>
		/// Initialises a new instance of the LinkedDictionary class by copying another dictionary.
		/// </summary>
		/// <param name="dictionary">The dictionary to copy.</param>
		public LinkedDictionary(IDictionary dictionary)
		{
			// Entries are copied in the source's enumeration order, which sets this dictionary's
			// iteration order.
			ArgumentHelper.CheckNotNull("dictionary",dictionary);

			_hashtable = new Hashtable(dictionary.Count);

			initialiseKeyLinks();

			IDictionaryEnumerator e = dictionary.GetEnumerator();
			
			while (e.MoveNext())
			{
				this.Add(e.Key,e.Value);
			}		
		}

		/// <summary>
		/// Gets a read-only collection of all the keys contained in the dictionary based
		/// upon the values of its <c>IDictionaryEnumerator</c>.
		/// </summary>
		/// <remarks>See <see cref="IDictionary.Keys"/>.</remarks>
		public ICollection Keys
		{
			get
			{
				IList keys = new ArrayList( this.Count );

				IDictionaryEnumerator e = this.GetEnumerator();

				while (e.MoveNext())
				{
					keys.Add( e.Key );
				}
			
				return ArrayList.ReadOnly(keys);
			}
		}

		/// <summary>
		/// Gets a read-only collection of all the values contained in the dictionary based
		/// upon the values of the dictionary's <c>IDictionaryEnumerator</c>.
		/// </summary>
		/// <remarks>See <see cref="IDictionary.Values"/>.</remarks>
		public ICollection Values
		{
			get
			{
				IList values = new ArrayList(this.Count);

				IDictionaryEnumerator e = this.GetEnumerator();

				while (e.MoveNext())
				{
					values.Add( e.Value );
				}
			
				return ArrayList.ReadOnly(values);
			}
		}

		/// <summary>
		/// Gets the number of <c>Key</c> and <c>Value</c> pairs contained in the <c>LinkedDictionary</c>.
		/// </summary>
		/// <remarks>See <see cref="ICollection.Count"/>.</remarks>
		public int Count
		{
			get
			{
				return _hashtable.Count;
			}
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the <c>LinkedDictionary</c>.
		/// This member is not supported.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				throw new NotSupportedException();
			}
		}

		/// <summary>
		/// Gets a value indicating whether access to the <c>LinkedDictionary</c> is synchronized (thread-safe).
		/// For a description of this member, see <see cref="ICollection.IsSynchronized"/>.
		/// </summary>
		/// <value><c>false</c>, because synchronisation is not supported.</value>
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the dictionary is read-only. For a description of this member,
		/// see <see cref="IDictionary.IsReadOnly"/>.
		/// </summary>
		/// <value><c>false</c>, the dictionary is mutable.</value>
		public bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the <c>LinkedDictionary</c> has a fixed size.
		/// For a description of this member, see <see cref="IDictionary.IsFixedSize"/>.
		/// </summary>
		/// <value><c>false</c>, the dictionary has a variable size.</value>
		public bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets or sets the value associated with the specified key. For a description of this member,
		/// see <see cref="IDictionary.this"/>.
		/// </summary>
		/// <remarks>
		/// When using this property to set the value of an existing key, the order of the dictionary
		/// is <i>not</i> changed.  To add a new key and value, use the <see cref="IDictionary.Add"/> method,
		/// which will ensure the order is affected correctly.
		/// </remarks>
		/// <param name="key">The key whose value to get or set.</param>
		public object this[object key]
		{
			get
			{
				return _hashtable[key];
			}
			set
			{
				// Checked before the store, since afterwards the key is always present and a new
				// key would never be linked.
				bool keyNotPresent = ! _hashtable.ContainsKey(key);
				_hashtable[key] = value;
				if (keyNotPresent) 
				{
					// ordering should only be affected when key is new
					this.AddKeyLink(key);
				}
				_version++;
			}
		}



		/// <summary>
		/// Determines whether the dictionary contains a specific key.
		/// </summary>
		/// <remarks>See <see cref="IDictionary.Contains"/>.</remarks>
		/// <param name="key">The key to locate in the dictionary.</param>
		/// <returns><c>true</c> if the dictionary contains an element with the specified key; otherwise, <c>false</c>.</returns>
		public bool Contains(object key)
		{
			return _hashtable.Contains(key);
		}

		/// <summary>
		/// Unsupported. Copies the dictionary elements to a one-dimensional
		/// <see cref="Array"/> instance at the specified index.
		/// </summary>
		/// <remarks>See <see cref="ICollection.CopyTo"/> for details.</remarks>
		public void CopyTo(Array array, int index)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// Returns a <c>IDictionaryEnumerator</c> that can iterate through the
		/// elements of the <c>LinkedDictionary</c>.
		/// </summary>
		/// <returns>
		/// A <c>IDictionaryEnumerator</c> for the dictionary. 
		/// </returns>
		/// <remarks>See <see cref="IDictionary.GetEnumerator"/> for details.</remarks>
		public IDictionaryEnumerator GetEnumerator()
		{
			return new KeyLinkEnumerator(_hashtable, _headerKeyLink, this); 
		}

		/// <summary>
		/// Adds a key and value to the dictionary.
		/// </summary>
		/// <remarks>See <see cref="IDictionary.Add"/> for details.</remarks>
		/// <param name="key">The key of the element to add.</param>
		/// <param name="value">The value of the element to add. 
		/// The value is allowed to be <c>null</c>.</param>
		public void Add(object key, object value)
		{
			// Hashtable.Add runs first so that a duplicate or null key throws before a link is
			// created, keeping list and table in step.
			_hashtable.Add(key, value);
			AddKeyLink(key);
			_version++;
		}


		/// <summary>
		/// Removes all elements from the dictionary.
		/// </summary>
		/// <remarks>See <see cref="IDictionary.Clear"/> for details.</remarks>
		public void Clear()
		{
			_hashtable.Clear();
			initialiseKeyLinks();
			_version++;
		}


		/// <summary>
		/// Removes the element with the specified key from the <c>LinkedDictionary</c>.
		/// </summary>
		/// <remarks>See <see cref="IDictionary.Remove"/> for details.</remarks>
		/// <param name="key">The key of the element to remove.</param>
		public void Remove(object key)
		{
			if (_hashtable.ContainsKey(key)) 
			{
				// The list walk below compares with Equals, so the key is found by value even when
				// a different instance was passed in.
				_hashtable.Remove(key);

				KeyLink currentKeyLink = _headerKeyLink;
				do
				{
					// Starts at the sentinel, whose key is null; the key cannot be null here
					// because ContainsKey has already accepted it.
					if ( key.Equals( currentKeyLink.Key ) ) 
					{
						KeyLink prevLink = currentKeyLink.Previous;
						KeyLink nextLink = currentKeyLink.Next;

						prevLink.Next = nextLink;
						nextLink.Previous = prevLink;
						break;
					}
					currentKeyLink = currentKeyLink.Next;
				}
				while (currentKeyLink != _headerKeyLink);
				// Only incremented when something was removed, so removing an absent key leaves
				// open enumerators valid.
				_version++;
			}
		}

		/// <summary>
		/// Returns an enumerator that can iterate through a collection.
		/// </summary>
		/// <returns>An <c>IEnumerator</c> that can be used to iterate through the collection.</returns>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}

		/// <summary>
		/// Determines whether the specified <see cref="object"/> is equal to the current <see cref="object"/>.
		/// </summary>
		/// <param name="obj">The <see cref="object"/> to compare with the current <see cref="object"/>.</param>
		/// <returns><c>true</c> if the specified <see cref="object"/> is equal to the current <see cref="object"/>; otherwise, <c>false</c>.</returns>
		public override bool Equals(object obj)
		{
			if (obj == this) 
			{
				return true;
			} 
			else if ( obj is LinkedDictionary ) 
			{
				LinkedDictionary dictionary = (LinkedDictionary) obj;

				// Equality and the hash code come from the hashtable alone, so two dictionaries
				// with the same pairs in different orders compare equal.
				return EqualsHelper.Equals(_hashtable, dictionary._hashtable);
			} 
			else 
			{
				return false;
			}
		}
      
		/// <summary>
		/// Implements the <see cref="object.GetHashCode"/> method.
		/// </summary>
		/// <returns>The HashCode value for this instance.</returns>
		public override int GetHashCode()
		{
			int hash = _hashtable.Count;
			foreach (object key in _hashtable.Keys)
			{
				hash ^= key.GetHashCode();
			}
			return hash;
		}

		private void initialiseKeyLinks() 
		{
			if (_headerKeyLink == null) 
			{
				_headerKeyLink = new KeyLink(null);
				_headerKeyLink.Previous = _headerKeyLink;
				_headerKeyLink.Next = _headerKeyLink;
			} 
			else 
			{
				// Unlinks every node of the old ring, sentinel included, before a fresh sentinel
				// replaces it on Clear.
				KeyLink currentKeyLink = _headerKeyLink;
				do 
				{
					KeyLink nextKeyLink = currentKeyLink.Next;
					currentKeyLink.Next = null;
					currentKeyLink.Previous = null;
					currentKeyLink = nextKeyLink;
				} 
				while ( currentKeyLink != _headerKeyLink );

				_headerKeyLink = new KeyLink(null);
				_headerKeyLink.Previous = _headerKeyLink;
				_headerKeyLink.Next = _headerKeyLink;
			}
		}

		private void AddKeyLink(object key)
		{
			KeyLink newKeyLink = new KeyLink(key);

			// simple double-linked list insertion
			
			KeyLink previousKeyLink = _headerKeyLink.Previous;
			// Appends just before the sentinel, which is the tail of the ring, so iteration
			// follows insertion order. Example: after adding a then b the ring is header, a, b,
			// header.
			previousKeyLink.Next = newKeyLink;
			newKeyLink.Previous = previousKeyLink;
			newKeyLink.Next = _headerKeyLink;
			_headerKeyLink.Previous = newKeyLink;
		}

		private class KeyLinkEnumerator : IDictionaryEnumerator
		{
			private Hashtable _hashtable;
			private KeyLink _initialKeyLink;
			private KeyLink _currentKeyLink;
			private LinkedDictionary _linkedDictionary;
			private int _version;

			public KeyLinkEnumerator(Hashtable hashtable, KeyLink initialKeyLink, LinkedDictionary linkedDictionary)
			{
				_hashtable = hashtable;
				_initialKeyLink = initialKeyLink;
				_currentKeyLink = _initialKeyLink;
				_linkedDictionary = linkedDictionary;
				// Records the dictionary version so that a later change makes MoveNext throw.
				_version = _linkedDictionary._version;
			}

			public object Key
			{
				get
				{
					checkPosition();
					return _currentKeyLink.Key;
				}
			}

			public object Value
			{
				get
				{
					checkPosition();
					return _hashtable[ _currentKeyLink.Key ];
				}
			}

			public DictionaryEntry Entry
			{
				get
				{
					checkPosition();
					return new DictionaryEntry(_currentKeyLink.Key, _hashtable[_currentKeyLink.Key]);
				}
			}

			public bool MoveNext()
			{
				// Runs before the end check, so an exhausted enumerator still throws if the
				// dictionary changed.
				if (_version != _linkedDictionary._version) 
				{
					throw new InvalidOperationException("The LinkedDictionary has been modified, which makes this IDictionaryEnumerator invalid");
				}
				if (_currentKeyLink == null)
				{
					return false;
				}
				else 
				{
					_currentKeyLink = _currentKeyLink.Next;
					if ( _currentKeyLink == _initialKeyLink )
					{
						// Reaching the sentinel again ends enumeration; null then marks "past the
						// end" and further calls return false.
						_currentKeyLink = null;
					}
					return (_currentKeyLink != null);
				}
			}

			public void Reset()
			{
				// Does not refresh _version, so after the dictionary changes Reset does not make
				// this enumerator usable again.
				_currentKeyLink = _initialKeyLink;
			}

			public object Current
			{
				get
				{
					return this.Entry;
				}
			}

			private void checkPosition()
			{
				// Covers both before the first MoveNext (on the sentinel) and after the end
				// (null).
				if (_currentKeyLink == null || _currentKeyLink == _initialKeyLink)
				{
					throw new InvalidOperationException("This enumerator is not positioned on a valid entry");
				}
			}
		}

		/// <summary>
		/// It would be more precise to name this class the "key link", not a "keylink". 
		/// It has a KEY, and it has two links (to other key link instances). <br />
		///	The word "key" appears here to be meaningless noise - adding no information. 
		///	All these class instances are "links", with "key" being incidental data ... <br />
		///     There is a link between each "a" and each "b" here, but there is 
		///     no such thing as a "keylink". <br />
		///	a -------> key --------> b
		/// </summary>
		[Serializable]
		private class KeyLink
		{
			private KeyLink _previous;
			private KeyLink _next;
			private object _key;

			public KeyLink(object key)
			{
				_key = key;
			}

			public object Key 
			{
				get 
				{
					return _key;
				}
				set
				{
					_key = value;
				}
			}

			public KeyLink Previous 
			{
				get
				{
					return _previous;
				}
				set
				{
					_previous = value;
				}
			}

			public KeyLink Next
			{
				get
				{
					return _next;
				}
				set
				{
					_next = value;
				}
			}
		}
	}

}
