using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{

	/// <summary>
	/// Contains Table-History-Data of the DataObject-Type SsoUserAuthenticationObj, filtered by its Stamp-Version-Number.
	/// </summary>
    public class SsoCustomUserRoleHistories : DictionaryBase
	{

        private IDictionary				  m_diction;
		private Root				m_Root;
		private DataObjectBase		m_Parent;

		/// <summary>
		/// Contains an enumerator for SsoCustomUserRoleHistories.
		/// </summary>
        public class SsoCustomUserRoleHistoriesEnumerator
		{
            private IEnumerator baseEnumerator;

			/// <summary>
			/// Constructor needed for enumerator of SsoCustomUserRoleHistories (FOR INTERNAL USE).
			/// </summary>
			/// <param name="baseEnum">the internal enumerator</param>
			/// <returns></returns>
			public SsoCustomUserRoleHistoriesEnumerator(IEnumerator baseEnum)
			{ 
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// To move to next entry, if possible.
			/// </summary>
			/// <returns>true on success; false if end is reached</returns>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Provides the current entry.
			/// </summary>
			/// <returns>the current SsoCustomUserRoleHistory</returns>
            public SsoCustomUserRoleHistory Current
			{
				get 
				{ 
					DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
                    return ((SsoCustomUserRoleHistory)entry.Value); 
				}
			}

			/// <summary>
			/// Rests the enumeration to its starting position.
			/// </summary>
			public void Reset()  
			{ 
				baseEnumerator.Reset(); 
			}
		}

        internal SsoCustomUserRoleHistories()
		{
			// The collection stores entries in its own dictionary, keyed by stamp version.
			m_diction = this;
		}

		/// <summary>
		/// Says, whether this Collection exists the given Stamp-Version-Number.
		/// </summary>
		/// <param name="key">Stamp-Version-Number to search for.</param>
		/// <returns>True = exists; False = does not exist</returns>
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}

		public void Clear()
		{
		}

		/// <summary>
		/// Initialize this Collection: set it's Root and Parent properties and loads the DataObjects, too.
		/// </summary>
		/// <param name="root">The Root object of this Collection</param>
		/// <param name="Parent">The parent DataObject (usually the class that instantiates this Collection)</param>
		public void Init(Root  root, DataObjectBase Parent) 
		{
			m_Root = root;
			if (Parent != null)
				m_Parent = Parent; 
			this.InitializeCollection();
		}

		/// <summary>
		///  Virtual method, should be overridden on instanciation by dynamically generated code (FOR INTERNAL USE).
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
				// History IDs are selected by the parent's object type and its upper-cased ID
				// string.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow row in dt.Rows)
				{
                    SsoCustomUserRoleHistory newObj = this.CreateMember(row);
					if (newObj != null)
						AddMemberToCollection(newObj); 
				}
			}
			catch(Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(SsoCustomUserRoleHistory Obj)
		{
			// Two entries with the same stamp version make Add throw, which aborts the whole load.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Access a HistoryObject by specifying its position.
		/// </summary>
		/// <param name="index">position of the needed entry</param>
		/// <returns>the SsoCustomUserRoleHistory</returns>
        public SsoCustomUserRoleHistory this[int index]
		{
			get
			{
				// Position lookup walks the dictionary each time, so the order is the hashtable's
				// and the cost grows with the count.
				int i = -1;
                SsoCustomUserRoleHistory obj = null;
				SsoCustomUserRoleHistoriesEnumerator enumerator = this.GetEnumerator();
				while(enumerator.MoveNext())
				{
					i++;
					obj = enumerator.Current;
					if (i == index)
						return obj;
				}
				return null;
			}
		}

        private SsoCustomUserRoleHistoriesEnumerator GetEnumerator()
		{
			return new SsoCustomUserRoleHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Access a HistoryObject by specifying its date and time.
		/// </summary>
		/// <param name="Index"></param>
		/// <returns>the SsoCustomUserRoleHistory; null if Index-entry does not exists</returns>
        public SsoCustomUserRoleHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		private SsoCustomUserRoleHistory TimeStamp(DateTime TimeStamp)
		{
            SsoCustomUserRoleHistory obj = null;
			SsoCustomUserRoleHistoriesEnumerator enumerator = this.GetEnumerator();
			while(enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj != null)
				{
					// Only an exact DateTime match is found; there is no nearest-earlier lookup.
					if (obj.StampTime.Equals(TimeStamp))
						return obj;
				}
			}
			return null;
		}

		/// <summary>
		/// Access a HistoryObject by specifying its Stamp-Version-Number.
		/// </summary>
		/// <param name="Version"></param>
		/// <returns>the SsoCustomUserRoleHistory; null if Stamp-Version-Number does not exist</returns>
        public SsoCustomUserRoleHistory GetHistoryByVersion(int Version)
		{
            SsoCustomUserRoleHistory obj = null;
			SsoCustomUserRoleHistoriesEnumerator enumerator = this.GetEnumerator();
			while(enumerator.MoveNext())
			{
				obj = enumerator.Current;
				// Entries are assumed non-null here, unlike in the timestamp search.
				if (obj.StampVersion == Version)
					return obj;
			}
			return null;
		}

		/// <summary>
		/// Creates an SsoCustomUserRoleHistory object from a DataRow (FOR INTERNAL USE).
		/// </summary>
		/// <param name="dr">the DataRow (DB)</param>
        protected internal SsoCustomUserRoleHistory CreateMember(DataRow dr)
		{      
            // Only the stamp data is read from the row; the member columns are left for the
            // history object to load.
            SsoCustomUserRoleHistory newObj = m_Root.Factory.CreateSsoCustomUserRoleHistory(m_Root, m_Parent);
			if (newObj != null)
				newObj.RefreshStamp(dr);
			return newObj;
		}
	}
}
