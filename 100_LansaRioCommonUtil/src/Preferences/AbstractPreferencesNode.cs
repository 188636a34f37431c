#region Using Directives

using System;
using System.Diagnostics;
using System.Xml.Serialization;
using System.Collections;

using LansaRio.Common.Util.Preferences.Event;

#endregion

namespace LansaRio.Common.Util.Preferences
{
	/// <summary>
	/// Base for one node in the settings tree. Every node shares its tree's root, and a node
	/// reaches its children only through its own case-insensitive child table. Subclasses supply
	/// the Storage* members that read and write the backing store.
	/// </summary>
	public abstract class AbstractPreferencesNode : IPreferencesNode
	{
		#region Constants

		/// <summary>
		/// The string form is used to build paths and the char form to split them.
		/// </summary>
		protected const string PathSeparator	= "/";
		protected const char   PathSeparatorChar= '/';

		#endregion

		#region Instance Variables

		private readonly AbstractPreferencesNode	_parent;
		private readonly AbstractPreferencesNode	_root;
		private readonly bool						_isSystemNode;
		private readonly string						_name;
		private readonly string						_absolutePath;
		/// <summary>
		/// This table caches the child nodes loaded so far, not every child in the store. Names
		/// that differ only in case map to the same entry.
		/// </summary>
		private readonly Hashtable					_children;

		/// <summary>
		/// Event that gets fired when a new child node is added under this node.
		/// </summary>
		private ChildNodeEventHandler childNodeAdded;
		/// <summary>
		/// Event that gets fired when a new child node is removed under this node
		/// </summary>
		private ChildNodeEventHandler childNodeRemoved;
		/// <summary>
		/// Event that gets fired when a preference is added or removed under this node.
		/// </summary>
		private PreferenceChangeEventHandler preferenceChanged;

		#endregion

		#region Abstract Methods

		/// <summary>
		/// Returns the preference for the given key treated as a string.
		/// Returns null if it there's no preference under the give key.
		/// </summary>
		/// <param name="key">key</param>
		/// <returns>string val</returns>
		protected abstract string StorageGetText(string key);

		/// <summary>
		/// Returns the preference for the given key as a byte array.
		/// Returns null if it there's no preference under the give key.
		/// </summary>
		/// <param name="key">key</param>
		/// <returns>byte[] val</returns>
		protected abstract byte[] StorageGetBinary(string key);

		/// <summary>
		/// Returns a de-serialized object for the given key.
		/// Returns null if it there's no preference under the give key.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="serializer">An XmlSerializer for the specific type for this key</param>
		/// <returns>object val</returns>
		protected abstract object StorageGetSerializedObject(string key, XmlSerializer serializer);

		/// <summary>
		/// Stores a string value as the preference under the given key.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="val">val</param>
		protected abstract void StoragePutText(string key, string val);

		/// <summary>
		/// Stores a byte array as the preference under the given key.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="val">val</param>
		protected abstract void StoragePutBinary(string key, byte[] val);

		/// <summary>
		/// Stores an object that is serializable as the preference
		/// under the given key.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="val">val</param>
		protected abstract void StoragePutSerializableObject(string key, object val);

		/// <summary>
		/// Removes all the preferences in this node from the backing.
		/// DOES NOT remove the child nodes under this node.
		/// </summary>
		protected abstract void StorageRemoveAllPreferencesFromNode();

		/// <summary>
		/// Retrieves the child node with the given child node name.
		/// Needed by the framework to populate the children.
		/// </summary>
		/// <param name="childNodeName">Name of the child node</param>
		/// <returns>An IPreferencesNode representing the child node</returns>
		protected abstract IPreferencesNode StorageGetChildNodeForPath(string childNodeName);

		/// <summary>
		/// Synchronize this node with the backing store
		/// </summary>
		protected abstract void StorageSynchronize();

		/// <summary>
		/// Removes this node and all preferences under this node from the backing store.
		/// </summary>
		protected abstract void StorageRemoveNode();

		/// <summary>
		/// Returns all the keys under this node.
		/// </summary>
		/// <returns>string[] keyarray</returns>
		protected abstract string[] StorageKeys();

		/// <summary>
		/// Removes the preference setting against the "key".
		/// </summary>
		/// <param name="key">key</param>
		/// <returns>returns true, if succeeded, false if something bad happened.</returns>
		protected abstract bool StorageRemovePreferenceFromNode(string key);

		#endregion

		/// <summary>
		/// Constructor with name and parent node.
		/// This constructor is not visible outside because we don't want users of this
		/// package creating preferences nodes by hand.
		/// </summary>
		/// <param name="parent">the parent node</param> 
		/// <param name="name">the name of the node</param>
		protected AbstractPreferencesNode(AbstractPreferencesNode parent, string name, bool isSystemNode)
		{
			if (name == null) 
			{
				throw new ArgumentNullException("name", "Argument name cannot be null");
			}
			
			// A null parent marks the root. The root must have the empty name and is the only node
			// whose path is the bare separator.
			if (parent == null)
			{
				if (!name.Equals(string.Empty))
					throw new ArgumentException("Root node has to have empty string as its name.", "name");
					
				_root = this;
				_absolutePath = PathSeparator;
			}
			else
			{
				if (name.Equals(string.Empty))
					throw new ArgumentException("Non-root node cannot have an empty string as its name.", "name");

				_root = parent._root;
				// The root's path already ends in the separator, so children of the root get "/a"
				// rather than "//a". A deeper node gets "/a" + "/" + "b" = "/a/b".
				if (parent == _root)
				{
					_absolutePath = parent._absolutePath + name;
				}
				else
				{
					_absolutePath = parent._absolutePath + PathSeparator + name;
				}
				// The child registers itself in the parent's table while it is being built. Since
				// the key is compared case-insensitively, a second child named "A" under a parent
				// that has "a" replaces the first entry.
				parent._children[name] = this;
			}
			
			_isSystemNode	= isSystemNode;
			_children		= new Hashtable(CaseInsensitiveHashCodeProvider.Default, CaseInsensitiveComparer.Default);
			_parent			= parent;
			_name			= name;
		}


		#region IPreferencesNode Members

		/// <summary>
		/// Returns the absolute path of this node.
		/// </summary>
		/// <value>path</value>
		public string AbsolutePath
		{
			get { return _absolutePath; }
		}


		/// <summary>
		/// Returns the name of all the child nodes.
		/// </summary>
		/// <value>an array of names of the subnodes.</value>
		public string[] ChildrenNames
		{
			get
			{
				if (hasBeenRemoved)
				{
					throw new InvalidOperationException("This node has been removed.");
				}
				
				ArrayList keysList = new ArrayList(_children.Keys);
				string[] keysArray = (string[])keysList.ToArray(typeof(string));
				// The sort is case-insensitive, so "b", "A", "c" come back as "A", "b", "c".
				// Children, by contrast, returns nodes in hash table order.
				Array.Sort(keysArray, CaseInsensitiveComparer.Default);
				return keysArray;
			}
		}


		/// <summary>
		/// Returns the child nodes under this node.
		/// </summary>
		/// <value>An array of subnodes.</value>
		public IPreferencesNode[] Children
		{
			get
			{
				if (hasBeenRemoved)
				{
					throw new InvalidOperationException("This node has been removed.");
				}
				
				int size = _children.Values.Count;
				IPreferencesNode[] childArray = new IPreferencesNode[size];
				_children.Values.CopyTo(childArray, 0);
				return childArray;
			}
		}


		/// <summary>
		/// Removes all the preferences under this node.
		/// Does not remove its children or other nodes.
		/// </summary>
		public void RemoveAllPreferences()
		{
			if (hasBeenRemoved)
			{
				throw new InvalidOperationException("This node has been removed.");
			}
			
			try 
			{
				StorageRemoveAllPreferencesFromNode();
			}
			catch (Exception exc) 
			{
				throw new PreferencesStorageException("Exception raised while removing all preferences from node: " + _name, exc);
			}
		}


		/// <summary>
		/// Returns the path of the node.
		/// </summary>
		/// <param name="pathName">path of the node</param>
        /// <returns>An IPreferencesNode corresponding to the path provided</returns>
		public IPreferencesNode GetNodeForPath(string pathName)
		{
			if (hasBeenRemoved)
			{
				throw new InvalidOperationException("This node has been removed.");
			}
			
			try 
			{
				IList names;
				// A path that starts with the separator is resolved from the root. Any other path
				// is resolved from this node.
				AbstractPreferencesNode startingNode = splitPathAndReturnStartingNode(pathName, out names);
				return GetNodeRecursive(startingNode, names);
				
			}
			catch (ArgumentException a) 
			{
				// Bad path syntax surfaces as an ArgumentException. Every other failure, including
				// storage errors, is wrapped in PreferencesStorageException.
				throw a;
			}
			catch (Exception exc) 
			{
				throw new PreferencesStorageException("Exception raised while trying to create node for: " + pathName, exc);
			}
		}


		/// <summary>
		/// Get the root node
		/// </summary>
		/// <value>root node</value>
		public IPreferencesNode Root
		{
			get { return _root; }
		}


		/// <summary>
		/// Checks if this node a system node or not
		/// </summary>
		/// <value>true/false</value>
		public bool IsSystemNode
		{
			get { return _isSystemNode; }
		}


		/// <summary>
		/// Checks if a node exists for a given path
		/// </summary>
		/// <param name="pathName">path</param>
		/// <returns>true/false</returns>
		public bool NodeExists(string pathName)
		{
			// "/" is answered here, before the removed check and before splitting. Splitting "/"
			// would give two empty names and be rejected as consecutive slashes.
			if (pathName.Equals(PathSeparator))  // Eager check.  Always exists
			{
				return true;
			}
			else if (pathName.Equals(string.Empty))
			{
				// The empty path refers to this node itself.
				return !hasBeenRemoved;
			}
			else
			{
				if (hasBeenRemoved)
				{
					throw new InvalidOperationException("This node has been removed.");
				}

				IList names;
				AbstractPreferencesNode startingNode = splitPathAndReturnStartingNode(pathName, out names);
				bool exists = true;
				// Only the cached child tables are walked and storage is never asked. A node that
				// exists in the store but has not been loaded through GetNodeForPath reports
				// false.
				foreach (string childName in names)
				{
					startingNode = (AbstractPreferencesNode)(startingNode._children[childName]);
					if (startingNode == null)
					{
						exists = false;
						break;
					}
				}
				return exists;
			}
		}


		/// <summary>
		/// Synchronizes all the subtree nodes as well as this node with the backing store
		/// </summary>
		public void SynchronizeWithStore()
		{
			try 
			{
				SynchronizeRecursive() ;
			}
			catch (Exception exc) 
			{
				throw new PreferencesStorageException("Exception raised while synchronizing with the backing storage", exc);
			}
		}

		/// <summary>
		/// Removes this node and its children and all the preferences from the
		/// backing store, but retains the hash table objects of the children.
		/// </summary>
		public void RemoveNode()
		{
			try 
			{
				// This check runs inside the try, so removing the root surfaces as a
				// PreferencesStorageException with the InvalidOperationException as its inner
				// exception.
				if (_root == this)
					throw new InvalidOperationException("Cannot remove a root node.");
				
				// The subtree is removed from storage first. The node is dropped from the parent's
				// table only if that succeeds, so a storage failure leaves this node still listed
				// under its parent.
				RemoveSubtree();
				_parent._children.Remove(_name);
			}
			catch (Exception exc) 
			{
				throw new PreferencesStorageException("Exception raised while removing node: " + _name, exc);
			}
		}


		/// <summary>
		/// Returns all the keys under this node
		/// Throws a PreferencesStorageException if an error occurs while getting keys.
		/// </summary>
		/// <value>keyarray</value>
		public string[] Keys
		{
			get 
			{
				if (hasBeenRemoved)
				{
					throw new InvalidOperationException("This node has been removed.");
				}
				
				try 
				{
					string[] keys = StorageKeys();
					// The array returned by storage is sorted in place, case-insensitively.
					Array.Sort(keys, CaseInsensitiveComparer.Default);
					return keys;
				}
				catch (Exception exc) 
				{
					throw new PreferencesStorageException("Exception raised while getting keys under this node: " + _name, exc);
				}
			}
		}


		/// <summary>
		/// Returns the name of this node.
		/// </summary>
		/// <value>name</value>
		public string Name
		{
			get { return _name; }
		}


		/// <summary>
		/// Returns the node that is the parent of this node.
		/// </summary>
		/// <value>parent node</value>
		public IPreferencesNode Parent
		{
			get { return _parent; }
		}


		/// <summary>
		/// Removes the preference setting against the key
		/// </summary>
		/// <param name="key">key</param>
		/// <returns>returns true, if succeeded, false if something bad happened.</returns>
		public bool RemovePreference(string key)
		{
			if (hasBeenRemoved)
			{
				throw new InvalidOperationException("This node has been removed.");
			}

			try
			{
				bool succeeded = StorageRemovePreferenceFromNode(key);

				// The null value marks a removal. The event fires even when storage reports false.
				PreferenceChangeEventArgs args = new PreferenceChangeEventArgs(key, null);
				OnPreferenceChanged(args);

				return succeeded;
			}
			catch (Exception exc)
			{
				throw new PreferencesStorageException("Exception raised while removing key: " + key + " from node: " + _name, exc);
			}
		}

		/// <summary>
		/// Gets the boolean value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="def">deafult</param>
		/// <returns>The value stored for the key.</returns>
		public bool GetBoolean(string key, bool def)
		{
			try
			{
				// A removed node, a null key, a missing key and unparsable text all end up
				// returning def here, because the checks in GetString run inside this try. For
				// example, "yes" returns def, while "true" and "True" both parse.
				string val = GetString(key);
				if (val != null)
				{
					return Boolean.Parse(val);
				}
				else
				{
					return (def); 
				}
			}
			catch (Exception e)
			{
				Debug.Fail("Error getting Boolean value from storage for key: " + key + ", returning default: " + def, e.StackTrace);
				return def;
			}
		}

		/// <summary>
		/// Gets the byte[] value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="def">deafult</param>
		/// <returns>The value stored for the key.</returns>
		public byte[] GetByteArray(string key, byte[] def) 
		{
			// Unlike the text-based getters, the removed-node and null-key checks sit outside the
			// try, so they throw instead of returning def.
			if (hasBeenRemoved)
			{
				throw new InvalidOperationException("This node has been removed.");
			}
			
			if (key == null) 
			{
				throw new ArgumentNullException("key", "key cannot be null");
			}
			
			try 
			{
				byte[] val = StorageGetBinary(key);
				if (val != null) 
				{
					return val;
				}
			}
			catch (Exception e) 
			{
				Debug.Fail("Error getting byte array value from storage for key: " + key, e.StackTrace);
			}
			
			return def;
		}

		/// <summary>
		/// Gets the double value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="def">deafult</param>
		/// <returns>The value stored for the key.</returns>
		public double GetDouble(string key, double def) 
		{
			try 
			{
				string val = GetString(key);
				if (val != null) 
				{
					// Text is parsed with the current culture, matching the value.ToString() used
					// by the indexer. A value written under one culture may fail to parse under
					// another, and then def is returned.
					return Double.Parse(val);
				}
				else 
				{
					return (def);
				}
			}
			catch (Exception e) 
			{
				Debug.Fail("Error getting Double value from storage for key: " + key + ", returning default: " + def, e.StackTrace);
				return def;
			}
		}

		/// <summary>
		/// Gets the float value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="def">deafult</param>
		/// <returns>The value stored for the key.</returns>
		public float GetSingle(string key, float def) 
		{
			try 
			{
				string val = GetString(key);
				if (val != null) 
				{
					return Single.Parse(val);
				}
				else 
				{
					return (def);
				}
			}
			catch (Exception e) 
			{
				Debug.Fail("Error getting Single value from storage for key: " + key + ", returning default: " + def, e.StackTrace);
				return def;
			}
		}

		/// <summary>
		/// Gets the int value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="def">deafult</param>
		/// <returns>The value stored for the key.</returns>
		public int GetInt32(string key, int def) 
		{
			try 
			{
				string val = GetString(key);
				if (val != null) 
				{
					// Text that is not a whole number in Int32 range returns def. For example,
					// "12.5" gives a FormatException and "3000000000" gives an OverflowException.
					return Int32.Parse(val);
				} 
				else 
				{
					return def;
				}
			}
			catch (Exception e) 
			{
				Debug.Fail("Error getting Int32 value from storage for key: " + key + ", returning default: " + def, e.StackTrace);
				return def;
			}
		}

		/// <summary>
		/// Gets the long value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="def">deafult</param>
		/// <returns>The value stored for the key.</returns>
		public long GetInt64(string key, long def) 
		{
			try 
			{
				string val = GetString(key);
				if (val != null) 
				{
					return Int64.Parse(val);
				}
				else 
				{
					return def;
				}
			}
			catch (Exception e) 
			{
				Debug.Fail("Error getting Int64 value from storage for key: " + key + ", returning default: " + def, e.StackTrace);
				return def;
			}
		}

		/// <summary>
		/// Gets the decimal value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="def">deafult</param>
		/// <returns>The value stored for the key.</returns>
		public decimal GetDecimal(string key, decimal def) 
		{
			try 
			{
				string val = GetString(key);
				if (val != null) 
				{
					decimal valAsDecimal = Decimal.Parse(val);
					return (valAsDecimal);
				}
				else 
				{
					return def;
				}
			}
			catch (Exception e) 
			{
				Debug.Fail("Error getting Decimal value from storage for key: " + key + ", returning default: " + def, e.StackTrace);
				return def;
			}
		}

		/// <summary>
		/// Gets the string value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="def">deafult</param>
		/// <returns>The value stored for the key.</returns>
		public string GetString(string key, string def) 
		{
			try 
			{
				string val = GetString(key);
				// Only a missing key, not an empty value, falls back to def.
				return val == null ? def : val;
			}
			catch (Exception e) 
			{
				Debug.Fail("Error getting String value from storage for key: " + key + ", returning default: " + def, e.StackTrace);
				return def;
			}
		}
		
		/// <summary>
		/// Gets the string value stored for the given key under this node.
		/// </summary>
		/// <param name="key">key</param>
		/// <returns>The value stored for the key.</returns>
		private string GetString(string key) 
		{
			if (hasBeenRemoved) 
			{
				throw new InvalidOperationException("This node has been removed.");
			}
			
			if (key == null) 
			{
				throw new ArgumentNullException("key", "key cannot be null");
			}

			return StorageGetText(key);
		}

		/// <summary>
		/// Returns a de-serialized object for the given key.
		/// Returns null if the de-serialized object is null or if an exception occurred while
		/// de-serializing the object.
		/// </summary>
		/// <param name="key">key</param>
		/// <param name="type">Type of the object whose key is to be stored</param>
		/// <param name="def">default</param>
		/// <returns>A serialized object.</returns>
		public object GetSerializedObject(string key, Type type, object def) 
		{
			if (hasBeenRemoved) 
			{
				throw new InvalidOperationException("This node has been removed.");
			}
			
			if (key == null) 
			{
				throw new ArgumentNullException("key", "key cannot be null");
			}

			try 
			{
				// A new serializer is built for each call. Any failure while building it or
				// deserializing returns def.
				XmlSerializer serializer = new XmlSerializer(type);
				object obj = StorageGetSerializedObject(key, serializer);
				return obj == null ? def : obj;
			}
			catch (Exception e) 
			{
				Debug.Fail("Error deserializing object from storage for key: " + key, e.StackTrace);
				return def;
			}
		}


		public object this[string key]
		{
			set
			{
				if (hasBeenRemoved) 
				{
					throw new InvalidOperationException("This node has been removed.");
				}
				
				if (key == null) 
				{
					throw new ArgumentNullException("key", "key cannot be null");
				}
				
				if (value == null) 
				{
					throw new ArgumentNullException("value", "value cannot be null");
				}
			
				try 
				{
					// Strings and every value type, including bool, enums and numbers, are stored
					// as ToString text and read back through the Get* parsers. byte[] is not a
					// value type, so it reaches the binary branch. Anything else is handed to the
					// serializable-object store.
					if (value is String || value is ValueType) 
					{
					    StoragePutText(key, value.ToString());
					}
					else if (value is byte[]) 
					{
						StoragePutBinary(key, (byte[])value);
					}
					else 
					{
						StoragePutSerializableObject(key, value);
					}

					PreferenceChangeEventArgs args = new PreferenceChangeEventArgs(key, value);
					// PreferenceChanged is raised only after the store call returns without an
					// exception.
					OnPreferenceChanged(args);
				}
				catch (Exception exc) 
				{
					// Store failures are reported through Debug.Fail and then rethrown, so the
					// caller is told that the value was not saved.
					Debug.Fail("Error setting value: " + Convert.ToString(value) + " for key: " + key, exc.StackTrace);
					throw new PreferencesStorageException("Exception raised while setting key: " + key + " in node: " + _name, exc);
				}
			}
		}

		#endregion

		#region Event Processing Methods and Events

		/// <summary>
		/// Method that raises the ChildNodeAdded event.
		/// </summary>
		/// <param name="args">Contains the child node that was added.</param>
		protected virtual void OnChildNodeAdded(ChildNodeEventArgs args)
		{
			// If there are no subscribers, ChildNodeAdded will be null
			if (childNodeAdded != null)
			{
				// Fires the event, thereby executing the subscribers' event handlers
				childNodeAdded (this, args);
			}
		}

		/// <summary>
		/// Event fired when a child node is added under this node.
		/// </summary>
		public event ChildNodeEventHandler ChildNodeAdded
		{
			add { childNodeAdded += value; }
			remove { childNodeAdded -= value; }
		}
		
		
		/// <summary>
		/// Method that raises the ChildNodeRemoved event.
		/// </summary>
		/// <param name="args">Contains the child node that was removed.</param>
		protected virtual void OnChildNodeRemoved(ChildNodeEventArgs args)
		{
			// If there are no subscribers, ChildNodeRemoved will be null
			if (childNodeRemoved != null)
			{
				// Fires the event, thereby executing the subscribers' event handlers
				childNodeRemoved (this, args);
			}
		}

		/// <summary>
		/// Event that gets fired when a new child node is removed under this node
		/// </summary>
		public event ChildNodeEventHandler ChildNodeRemoved
		{
			add { childNodeRemoved += value; }
			remove { childNodeRemoved -= value; }
		}

		/// <summary>
		/// Method that raises the PreferenceChanged event.
		/// </summary>
		/// <param name="args">Contains the preference that was added or deleted.</param>
		protected virtual void OnPreferenceChanged(PreferenceChangeEventArgs args)
		{
			// If there are no subscribers, preferenceChanged will be null
			if (preferenceChanged != null)
			{
				// Fires the event, thereby executing the subscribers' event handlers
				preferenceChanged (this, args);
			}
		}

		/// <summary>
		/// Event that gets fired when a preference is added or removed under this node.
		/// </summary>
		public event PreferenceChangeEventHandler PreferenceChanged
		{
			add { preferenceChanged += value; }
			remove { preferenceChanged -= value; }
		}

		#endregion

		#region Private Methods

		/// <summary>
		/// Set only by RemoveSubtree after storage removal succeeds, and never reset. Once set,
		/// most members throw InvalidOperationException.
		/// </summary>
		private bool hasBeenRemoved = false;


		/// <summary>
		/// Splits a path into child names and picks the node to start from. A leading empty name
		/// means an absolute path, so the walk starts at the root and that name is dropped. An
		/// empty name anywhere else, including one from a trailing slash such as "a/", throws
		/// ArgumentException. The empty path splits into a single empty name, so it yields the root
		/// with no names to walk.
		/// </summary>
		private AbstractPreferencesNode splitPathAndReturnStartingNode(string pathName, out IList names)
		{
			AbstractPreferencesNode startingNode = this;
			string[] splitNames = pathName.Split(PathSeparatorChar);

			names = new ArrayList(splitNames);

			for (int i = 0, count = names.Count; i < count; i++)
			{
				if (names[i].Equals(string.Empty))
				{
					if (i == 0)
					{
						startingNode = _root;
					}
					else
					{
						throw new ArgumentException("pathName contains consecutive slashes: " + pathName, "pathName");
					}
				}
			}

			if (names[0].Equals(string.Empty))
			{
				names.RemoveAt(0);
			}

			return startingNode;
		}

		
		/// <summary>
		/// Consumes names from the front of the list, so the caller's list is emptied.
		/// </summary>
		private AbstractPreferencesNode GetNodeRecursive(AbstractPreferencesNode startingNode, IList names)
		{
			if (names.Count > 0)
			{
				string name = (string)(names[0]);
				AbstractPreferencesNode childNode = (AbstractPreferencesNode)(startingNode._children[name]);

				if (childNode == null)
				{
					// A child missing from the cache is obtained from storage and cached. The
					// result must be an AbstractPreferencesNode, or the cast throws.
					childNode = (AbstractPreferencesNode)(startingNode.StorageGetChildNodeForPath(name));
					startingNode._children[name] = childNode;

					ChildNodeEventArgs childNodeArgs = new ChildNodeEventArgs(childNode);
					startingNode.OnChildNodeAdded(childNodeArgs);
				}
				startingNode = childNode;

				names.RemoveAt(0);
				// The recursion runs on the child itself, so the `this` returned when the list is
				// empty is the node the path ends at.
				return startingNode.GetNodeRecursive(startingNode, names);
			}
			
			return this;
		}


		/// <summary>
		/// Synchronize all the nodes under this node by traversing the hierarchy recursively
		/// </summary>
		private void SynchronizeRecursive()
		{
			if (hasBeenRemoved) 
			{
				throw new InvalidOperationException("This node has been removed.");
			}
			
			// Children are synchronized before this node, so the whole subtree is written
			// bottom-up.
			foreach (AbstractPreferencesNode node in _children.Values)
			{
				node.SynchronizeRecursive();
			}
			StorageSynchronize();
		}

		/// <summary>
		/// Removes all the subtree nodes under this node.
		/// </summary>
		private void RemoveSubtree()
		{
			if (hasBeenRemoved) 
			{
				throw new InvalidOperationException("This node has been removed.");
			}
			
			// Children are removed from storage before their parent. The table is cleared only
			// after the loop, because changing it during enumeration would throw.
			foreach (AbstractPreferencesNode node in _children.Values)
			{
				node.RemoveSubtree();
			}
			_children.Clear();

			StorageRemoveNode();
			// The flag is set only after StorageRemoveNode succeeds, so a failure leaves this node
			// usable.
			hasBeenRemoved = true;

			ChildNodeEventArgs args = new ChildNodeEventArgs(this);
			// The ChildNodeRemoved event is raised on the parent, not on the removed node.
			_parent.OnChildNodeRemoved(args);
		}

		#endregion
	}
}
