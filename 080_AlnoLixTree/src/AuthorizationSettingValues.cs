/*
 * Provides the typed collection of AuthorizationSettingValue objects on top of DataCollectionBase,
 * plus two history record types and a history collection. The collection gets members in two ways:
 * CreateMember builds them from database rows through the root's factory, and Add creates new
 * ones. It finds members by Guid directly, or by position, either by walking the enumerator or
 * through the shared position-to-Guid order list. RummageTrashcan copies trashed members into a
 * separate read-only collection and reloads when none are cached. AuthorizationObjectHistories
 * loads one parent's history records in Init, keys each by its stamp version, and then serves
 * lookups by position, timestamp or version.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools.Cache;
using AlnoLix.Tools.Transaction;
using AlnoLix.Tools.Search;

namespace AlnoLix.Tree
{	
	/// <summary>
	/// Implements the Collection Class for the AuthorizationSettingValue Type.
	/// </summary>
	public class AuthorizationSettingValues: DataCollectionBase
	{
        // Constructors
        /// Hidden New Constructor
        protected internal AuthorizationSettingValues(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}
		
		
		/// <summary>
		/// Looks a member up by identifier after the base CheckTimeStamp and OnAccess calls. A
		/// missing key gives a null result unless the root's IndexerThrowsException flag is set, in
		/// which case the exception carries the object type and the key.
		/// </summary>
		public AuthorizationSettingValue this[System.Guid key]
		{
			get	
			{	
                CheckTimeStamp();
                OnAccess();
                object tempKey = m_diction[key];
                if (tempKey == null)
                {
                    if (this.Root().IndexerThrowsException)
                    { throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key); }
                }
                return (AuthorizationSettingValue)tempKey;
			}
		}
		
		
		/// <summary>
		/// Resolves a zero-based position in one of two ways. Without an order list, it walks the
		/// enumerator and counts, so the position follows dictionary enumeration order. With an
		/// order list, it maps the position to a Guid and defers to the Guid indexer, so that path
		/// can throw under the root's flag. Positions past the end return null.
		/// </summary>
		public AuthorizationSettingValue this[Int32 Index]
		{
			get	
			{ 	
                int i = -1;
                AuthorizationSettingValue entry = null;
                if (m_orderlist == null)
                {
				    AuthorizationSettingValuesEnumerator pEnum = GetEnumerator();
				    while (pEnum.MoveNext())
				    {
					    i += 1;
					    entry = pEnum.Current;
					    if (i == Index)
                        {
                            return entry;
                        }
				    }
				}
                else
                {
                    // When the position lies beyond the order list, members that are in the
                    // dictionary but not yet listed are appended at the next free positions.
                    // Example: the list holds two ids and the dictionary holds three members;
                    // asking for position 2 appends the third member's id under key 2 and returns
                    // that member.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (System.Collections.DictionaryEntry keypair in m_diction)
                        {
                            DataObjectBase member = (DataObjectBase)keypair.Value;
                            System.Guid id = member.Identification();
                            if (!m_orderlist.ContainsValue(id))
                            {
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                            }
                        }
                        
                    }
                    // Tested again after the append step, because the list may now be long enough;
                    // a position still out of range falls through to the final null.
                    if (Index < m_orderlist.Count)
                    {
                        System.Guid key = m_orderlist[Index];
                        return this[key];
                    }
                }
				return null;
			}
		}
        
        /// GetEnumerator
        public AuthorizationSettingValuesEnumerator GetEnumerator()
        {
            // Enumeration runs the same CheckTimeStamp and OnAccess calls as the indexers. The
            // wrapper unwraps DictionaryEntry values, so items come in the dictionary's order, not
            // the order list's.
            CheckTimeStamp();
            OnAccess();
            return new AuthorizationSettingValuesEnumerator(base.GetEnumerator());
        }
        
        /// Rummage through the Trashcan and put all the items back in a collection
        public AuthorizationSettingValues RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The result is a separate read-only collection without a parent, marked as trash. It
            // carries this collection's root and where clause before any reload below.
            AuthorizationSettingValues tmp = new AuthorizationSettingValues(null, true);
            tmp.m_isTrash = true;
            tmp.Root(Root());
            tmp.m_WhereClause = m_WhereClause;
            // Null trashcan values are skipped; each remaining one is keyed by its own
            // identification in the new collection.
            foreach (System.Collections.DictionaryEntry dictionEntry in m_trashcan)
            {
                AuthorizationSettingValue tmpValue = (AuthorizationSettingValue)dictionEntry.Value;
                if (tmpValue != null)
                {
                    tmp.m_diction.Add(tmpValue.Identification(), tmpValue);
                }
            }
            if (tmp.Count == 0)
            {
                // not a single one is left in the trashcan, so get from the database
                try
                {
                    tmp.Refresh(true);
                    foreach (DataObjectBase entry in tmp)
                    {
                        // put all the result in the trashcan to make it faster next time
                        m_trashcan[entry.Identification()] = entry;
                    }
                }
                catch (System.Exception e)
                {
                    // Exceptions from the reload are logged and swallowed, so a failed reload
                    // looks to the caller the same as an empty trashcan.
                    Log.LOG.WriteError(e);
                }
            }
            // Callers get null, not an empty collection, when neither the trashcan nor the reload
            // produced anything.
            if (tmp.Count == 0)
            { return null; }
            else
            { return tmp; }
        }
		

        /// <summary>
        /// This type name is what MemberDoesNotExistOrIsNotAccessibleException and
        /// CollectionIsReadOnlyException receive from this collection.
        /// </summary>
        public override string ObjectType()
        {
            return "AuthorizationSettingValue";
        }
        /// <summary>
        /// CreateMember reads each member's Guid from the column named here.
        /// </summary>
        internal override string IdentificationColumn()
        {
            return "ID";
        }
        internal override bool IsSsoMember()
        {
            return false;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }
        /// <summary>
        /// Unlike DatabaseAuthenticationTypes and MetaTableTypes, which return false, this
        /// collection reports checkout as enabled.
        /// </summary>
        internal override bool CheckoutEnabled()
        {
            return true;
        }

        /// <summary>
        /// Parses the ID column text into a Guid, which throws FormatException for text that is not
        /// a Guid before the factory is called. It then asks the root's factory for the object with
        /// that id.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            System.Guid tempID = new System.Guid(dr[IdentificationColumn()].ToString());
            AuthorizationSettingValue newObj = this.Root().Factory.CreateAuthorizationSettingValue(tempID, this, IsReadOnly);
            if (newObj != null)
            {
                // The row is copied into the object only when the object is neither valid nor
                // checked out, so an already valid or checked-out object keeps its in-memory
                // state.
                if (!newObj.IsValid)
                {
                    if (!(newObj.IsCheckedout))
                    {
                        newObj.Refresh(dr);
                    }
                }
            }
            // The row's StampStatus value is converted to an int and cast to EObjectStatus before
            // InitStatus and PostInitialize run. Any exception here, such as a missing column, is
            // swallowed, and the object is still returned.
            try
            {
                int tmpState = Convert.ToInt32(dr["StampStatus"]);
                AlnoLix.ServerAPI.Database.EObjectStatus tmpStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)tmpState;
                newObj.InitStatus(tmpStatus, false);
                newObj.PostInitialize();
            }
            catch (System.Exception)
            {
            }
            return newObj;
        }

        /// <summary>
        /// Add a new object to the collection and return a pointer to it.
        /// </summary>
        public AuthorizationSettingValue Add() { return Add(System.Guid.NewGuid()); }
        /// <summary>
        /// Gets a member for the given id from the factory, marks it New through InitStatus, and
        /// runs PostInitialize before adding it to the collection. A null from the factory leaves
        /// the collection unchanged and returns null.
        /// </summary>
        public AuthorizationSettingValue Add(System.Guid id)
        {
            OnAccess();
            AuthorizationSettingValue entry = null;
            if (!(IsReadOnly))
            {
                AuthorizationSettingValue newAuthorizationSettingValue = this.Root().Factory.CreateAuthorizationSettingValue(id, this, IsReadOnly);
                if (newAuthorizationSettingValue != null)
                {
                    newAuthorizationSettingValue.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    newAuthorizationSettingValue.PostInitialize();
                    AddMemberToCollection(newAuthorizationSettingValue);
                    entry = newAuthorizationSettingValue;
                }
            }
            else
            {
                // A read-only collection throws here instead of returning null.
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return entry;
        }
        /// <summary>
        /// Typed wrapper over the base enumerator. Each underlying Current is a DictionaryEntry,
        /// and its Value is cast to AuthorizationSettingValue.
        /// </summary>
        public class AuthorizationSettingValuesEnumerator
        {
            private IEnumerator baseEnumerator;

            public AuthorizationSettingValuesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public AuthorizationSettingValue Current
            {
                get
                {
                    object temp = baseEnumerator.Current;
                    return (AuthorizationSettingValue)((System.Collections.DictionaryEntry)temp).Value;
                }
            }
            public void Reset() { baseEnumerator.Reset(); }
        }
	}
	
	
    /*<FileInfo>
        <summary>Implements the History Class for the AuthorizationSettingValue Type. Inherits form HistoryBase</summary>
    </FileInfo>*/
	public class AuthorizationSettingValueHistory : HistoryBase
	{
		private System.Guid m_ID = System.Guid.Empty;
		private System.Guid m_IDSetting = System.Guid.Empty;
		private System.Guid m_IDAuthorizationObject = System.Guid.Empty;
		private string m_Value;
				
		internal AuthorizationSettingValueHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Copies one history row into the fields. The Guid columns go through DWConvertion.ToGuid,
		/// and a DBNull in the Value column becomes null instead of failing the string cast.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{			
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			if (!(dr["Value"] is System.DBNull))
				m_Value = (String)dr["Value"];
			else
				m_Value = null;
		}
		
#region Properties
			
		/// <summary>
		/// Each property calls GetMembers first while the base reports the record as not Loaded, so
		/// the fields are filled on the first read.
		/// </summary>
		public System.Guid ID 
		{
			get	
			{
				if(!Loaded)
				    GetMembers();
    			return m_ID;
			}
		}
		
		public System.Guid IDSetting 
		{
			get	
			{
				if(!Loaded)
				    GetMembers();
    			return m_IDSetting;
			}
		}
		
		public System.Guid IDAuthorizationObject 
		{
			get	
			{
				if(!Loaded)
				    GetMembers();
    			return m_IDAuthorizationObject;
			}
		}
		
		public string Value
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Value;
			}
		}
		
#endregion
	}
	
	/*<FileInfo>
        <summary>Implements the History Class for the AuthorizationObjectRepositoryRole Type. 
            Inherits form HistoryBase
        </summary>
    </FileInfo>*/
	public class AuthorizationObjectRepositoryRoleHistory : HistoryBase
	{
		private System.Guid m_ID = System.Guid.Empty;
		private System.Guid m_IDRepositoryRole = System.Guid.Empty;
		private System.Guid m_IDAuthorizationObject = System.Guid.Empty;
				
		internal AuthorizationObjectRepositoryRoleHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Uses the same row-to-field pattern as AuthorizationSettingValueHistory, here for the
		/// repository role link columns.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{			
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRepositoryRole = DWConvertion.ToGuid(dr["IDRepositoryRole"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
		}
		
#region Properties
			
		public System.Guid ID 
		{
			get	
			{
				if(!Loaded)
				    GetMembers();
    			return m_ID;
			}
		}
		
		public System.Guid IDRepositoryRole 
		{
			get	
			{
				if(!Loaded)
				    GetMembers();
    			return m_IDRepositoryRole;
			}
		}
		
		public System.Guid IDAuthorizationObject 
		{
			get	
			{
				if(!Loaded)
				    GetMembers();
    			return m_IDAuthorizationObject;
			}
		}
		
#endregion
	}
	
    /// <summary>
    /// Holds the history records of one parent object in DictionaryBase's inner table, each keyed
    /// by its StampVersion.
    /// </summary>
    public class AuthorizationObjectHistories : System.Collections.DictionaryBase
    {
        private IDictionary m_diction;
        private AlnoLix.Tree.Root m_Root;
        private AlnoLix.Tree.DataObjectBase m_Parent;

        // Constructors
        /// Hidden New Constructor
        internal AuthorizationObjectHistories()
        {
            // Pointing m_diction at this object routes Add, Contains and enumeration through
            // DictionaryBase's IDictionary implementation.
            m_diction = this;
        }
        /// <summary>
        /// The range check runs before the cast because a narrowing cast to int wraps when
        /// unchecked: 4294967297 would become 1 and could falsely match version 1.
        /// </summary>
        public bool Contains(long key) { return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key); }
        public new void Clear() { }

        /// <summary>
        /// Must run before any lookup. It stores the root, keeps the earlier parent when null is
        /// passed, and loads records only while the collection is empty, so a second Init adds no
        /// duplicates.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }
        protected virtual bool InitializeCollection()
        {
            if (Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }
        private void GetMembers()
        {
            try
            {
                // Fetches history rows for the parent's object type and upper-cased identifier. A
                // null root or parent fails here, and any exception reaches the caller.
                DataTable tbl = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in tbl.Rows)
                {
                    AuthorizationObjectHistory newObj = CreateMember(dr);
                    if (newObj != null)
                    {
                        AddMemberToCollection(newObj);
                    }
                }
            }
            catch (System.Exception e)
            {
                throw e;
            }
        }
        /// <summary>
        /// Records are keyed by StampVersion, so a second record with the same version makes
        /// DictionaryBase's Add throw ArgumentException.
        /// </summary>
        internal void AddMemberToCollection(AuthorizationObjectHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
		/// <summary>
		/// The position follows the inner hash table's enumeration order, not version or time
		/// order. Out-of-range positions return null.
		/// </summary>
		public AuthorizationObjectHistory this[int index]
		{
			get	
			{	
				int i = -1;
				AuthorizationObjectHistory entry = null;
                AuthorizationObjectHistoriesEnumerator pEnum = GetEnumerator();
				while (pEnum.MoveNext())
				{
					i += 1;
					entry = pEnum.Current;
					if (i == index)
						return entry;
				}
				return null;
			}
		}
        private AuthorizationObjectHistoriesEnumerator GetEnumerator()
        {
            return new AuthorizationObjectHistoriesEnumerator(m_diction.GetEnumerator());
        }
        public AuthorizationObjectHistory this[System.DateTime Index]
        {
		    get	
		    { 
                return TimeStamp(Index); 
            }
        }
        /// <summary>
        /// Returns the first record whose StampTime equals the given value exactly, or null. A time
        /// that falls between two stamps matches nothing.
        /// </summary>
        private AuthorizationObjectHistory TimeStamp(System.DateTime TimeStamp)
        {
            AuthorizationObjectHistory entry = null;
            AuthorizationObjectHistoriesEnumerator pEnum = GetEnumerator();
            while (pEnum.MoveNext())
            {
                entry = pEnum.Current;
                if (entry != null)
                {
                    if (entry.StampTime.Equals(TimeStamp))
                        return entry;
                }
            }
            return null;
        }
        /// <summary>
        /// Scans the values and compares StampVersion; returns null when no record has that
        /// version.
        /// </summary>
        public AuthorizationObjectHistory GetHistoryByVersion(int Version)
        {
            AuthorizationObjectHistory entry = null;
            AuthorizationObjectHistoriesEnumerator pEnum = GetEnumerator();
            while (pEnum.MoveNext())
            {
                entry = pEnum.Current;
                if (entry.StampVersion == Version)
                { return entry; }
            }
            return null;
        }
        /// <summary>
        /// RefreshStamp fills the record from the row, and it must run before AddMemberToCollection
        /// reads StampVersion as the key.
        /// </summary>
        protected internal AuthorizationObjectHistory CreateMember(DataRow dr)
        { 
            AuthorizationObjectHistory newObj = m_Root.Factory.CreateAuthorizationObjectHistory(m_Root, m_Parent);
            if (newObj != null)
            {
                newObj.RefreshStamp(dr);
            }
            return newObj;
        }
        public class AuthorizationObjectHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public AuthorizationObjectHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public AuthorizationObjectHistory Current
            {
                get
                {
                    object temp = baseEnumerator.Current;
                    return (AuthorizationObjectHistory)((System.Collections.DictionaryEntry)temp).Value;
                }
            }
            public void Reset() { baseEnumerator.Reset(); }
        }

    }
}
