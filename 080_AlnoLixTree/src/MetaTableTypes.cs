/*
 * Holds MetaTableType objects in a DataCollectionBase and also defines
 * DatabaseProviderDataTypeHistories. The collection looks members up by Guid, by position, by
 * case-insensitive name and by EMetaTableType. The name lookup walks the enumerator, the enum
 * lookup maps to a Guid, and the position lookup uses the order list when one is present. Members
 * are built from rows or created through Add via the root's factory. The history collection must
 * be set up through Init, which loads the parent's history rows keyed by StampVersion, before it
 * serves lookups by position, timestamp or version.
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
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{	
	/// <summary>
	/// Implements the Collection Class for the MetaTableType Type.
	/// </summary>
	public class MetaTableTypes: DataCollectionBase
	{
        // Constructors
        /// Hidden New Constructor
        protected internal MetaTableTypes(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}
		
		
		/// <summary>
		/// Runs CheckTimeStamp and OnAccess, then returns the keyed member. A missing key gives
		/// null, or throws when the root's IndexerThrowsException flag is set.
		/// </summary>
		public MetaTableType this[System.Guid key]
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
                return (MetaTableType)tempKey;
			}
		}
		
		
		/// <summary>
		/// Either counts through the enumerator or, when an order list exists, maps the position to
		/// a Guid and uses the Guid indexer. A position past the end gives null.
		/// </summary>
		public MetaTableType this[Int32 Index]
		{
			get	
			{ 	
                int i = -1;
                MetaTableType entry = null;
                if (m_orderlist == null)
                {
				    MetaTableTypesEnumerator pEnum = GetEnumerator();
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
                    // Unlisted dictionary members are appended at the end of the order list, each
                    // under the list's current count. Example: a list of 3 and 4 members means
                    // position 3 appends the missing member at key 3.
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
                    // Tested after the append step, because the list may now reach the position.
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
        public MetaTableTypesEnumerator GetEnumerator()
        {
            // Enumeration order is the dictionary's own order, not the order list's.
            CheckTimeStamp();
            OnAccess();
            return new MetaTableTypesEnumerator(base.GetEnumerator());
        }
        
        /// Rummage through the Trashcan and put all the items back in a collection
        public MetaTableTypes RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash collection is read-only and parentless, marked as trash, and it takes this
            // collection's root and where clause.
            MetaTableTypes tmp = new MetaTableTypes(null, true);
            tmp.m_isTrash = true;
            tmp.Root(Root());
            tmp.m_WhereClause = m_WhereClause;
            // Null trashcan entries are skipped; the rest are keyed by their identification.
            foreach (System.Collections.DictionaryEntry dictionEntry in m_trashcan)
            {
                MetaTableType tmpValue = (MetaTableType)dictionEntry.Value;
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
                    // Only logged, so a failing reload ends in the same null result as an empty
                    // trashcan.
                    Log.LOG.WriteError(e);
                }
            }
            // Callers get null instead of an empty collection when nothing was found.
            if (tmp.Count == 0)
            { return null; }
            else
            { return tmp; }
        }
		
		/// <summary>
		/// access to the list by name.
		/// Returns 'null' if membername doesn't exist.</summary>
		public MetaTableType this[string memberName]
		{
			// A null from Name throws only when the root's flag is set. A null memberName counts
			// as missing.
			get	
			{ 	
                CheckTimeStamp();
                OnAccess();
                MetaTableType obj = Name(memberName);
                if (obj == null)
                {
                    if (this.Root().IndexerThrowsException)
                    { throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName); }
                }
				return obj; 
			}
		}
		
        /// Check whether a member with the specified Name exists in the collection
        public bool ContainsName(string name)
        {
            // Never throws for a missing name, even when the root's IndexerThrowsException flag is
            // set.
            return (Name(name) != null);
        }

		/// <summary>
		/// Returns the first member whose name, upper-cased under the current culture, equals the
		/// upper-cased argument; nameless members are skipped. Each call is a full linear walk.
		/// </summary>
		private MetaTableType Name(string membername)
		{
            if (membername == null) { return null; }
			MetaTableType entry = null;
			MetaTableTypesEnumerator pEnum = GetEnumerator();
			
			while (pEnum.MoveNext())
			{
				entry = pEnum.Current;
				if ((entry != null) && (entry.Name != null) && (entry.Name.ToString().ToUpper().Equals(membername.ToUpper())))
					return entry;
			}
			return null;
		}

		/// <summary>
		/// Access to list by enumerated type.
		/// Returns 'null' if enum doesn't exist.</summary>
		public MetaTableType this[EMetaTableType enumKey]
		{
			// GetEnumID turns the enum value into its Guid, so lookup and the null-or-throw rule
			// are those of the Guid indexer.
			get
			{
                System.Guid UniqueID = MetaTableType.GetEnumID(enumKey);
                return this[UniqueID];
			}
		}

        /// <summary>
        /// This name appears in MemberDoesNotExistOrIsNotAccessibleException and
        /// CollectionIsReadOnlyException.
        /// </summary>
        public override string ObjectType()
        {
            return "MetaTableType";
        }
        /// <summary>
        /// CreateMember reads each member's Guid from this column.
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
        internal override bool CheckoutEnabled()
        {
            return false;
        }

        /// <summary>
        /// The ID column text must parse as a Guid, or FormatException is thrown before the factory
        /// call.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            System.Guid tempID = new System.Guid(dr[IdentificationColumn()].ToString());
            MetaTableType newObj = this.Root().Factory.CreateMetaTableType(tempID, this, IsReadOnly);
            if (newObj != null)
            {
                // The row is applied only to an object that is neither valid nor checked out, so
                // existing in-memory state is kept.
                if (!newObj.IsValid)
                {
                    if (!(newObj.IsCheckedout))
                    {
                        newObj.Refresh(dr);
                    }
                }
            }
            try
            {
                // The status given to each loaded member is EObjectStatus value 0, not a value
                // read from the row. Failures in InitStatus or PostInitialize are swallowed.
                EObjectStatus tmpStatus = 0;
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
        public MetaTableType Add() { return Add(System.Guid.NewGuid()); }
        /// <summary>
        /// The new member is marked New and post-initialised before it is added. A null from the
        /// factory returns null and adds nothing.
        /// </summary>
        public MetaTableType Add(System.Guid id)
        {
            OnAccess();
            MetaTableType entry = null;
            if (!(IsReadOnly))
            {
                MetaTableType newTableType = this.Root().Factory.CreateMetaTableType(id, this, IsReadOnly);
                if (newTableType != null)
                {
                    newTableType.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    newTableType.PostInitialize();
                    AddMemberToCollection(newTableType);
                    entry = newTableType;
                }
            }
            else
            {
                // A read-only collection throws instead of returning null.
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return entry;
        }
        /// <summary>
        /// Unwraps each DictionaryEntry Value into a MetaTableType.
        /// </summary>
        public class MetaTableTypesEnumerator
        {
            private IEnumerator baseEnumerator;

            public MetaTableTypesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public MetaTableType Current
            {
                get
                {
                    object temp = baseEnumerator.Current;
                    return (MetaTableType)((System.Collections.DictionaryEntry)temp).Value;
                }
            }
            public void Reset() { baseEnumerator.Reset(); }
        }
	}
    /// <summary>
    /// Holds the history records of one parent object in DictionaryBase's inner table, keyed by
    /// StampVersion.
    /// </summary>
    public class DatabaseProviderDataTypeHistories : System.Collections.DictionaryBase
    {
        private IDictionary m_diction;
        private AlnoLix.Tree.Root m_Root;
        private AlnoLix.Tree.DataObjectBase m_Parent;

        // Constructors
        /// Hidden New Constructor
        internal DatabaseProviderDataTypeHistories()
        {
            // With m_diction set to this object, Add, Contains and enumeration use
            // DictionaryBase's IDictionary implementation.
            m_diction = this;
        }
        /// <summary>
        /// The range test comes before the cast so that an out-of-range long cannot wrap into a
        /// small version number: 4294967298 would become 2 under an unchecked cast.
        /// </summary>
        public bool Contains(long key) { return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key); }
        public new void Clear() { }

        /// <summary>
        /// Call this before any lookup. A null parent keeps the earlier parent, and records load
        /// only while the collection is empty, so repeating Init does not duplicate them.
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
                // Queries history rows for the parent's object type and upper-cased identifier.
                // This needs a root and a parent, and it passes any exception on to the caller.
                DataTable tbl = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in tbl.Rows)
                {
                    DatabaseProviderDataTypeHistory newObj = CreateMember(dr);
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
        /// Two records with the same StampVersion make DictionaryBase's Add throw
        /// ArgumentException.
        /// </summary>
        internal void AddMemberToCollection(DatabaseProviderDataTypeHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
		/// <summary>
		/// The position follows hash table enumeration order, not version or time order. A position
		/// out of range returns null.
		/// </summary>
		public DatabaseProviderDataTypeHistory this[int index]
		{
			get	
			{	
				int i = -1;
				DatabaseProviderDataTypeHistory entry = null;
                DatabaseProviderDataTypeHistoriesEnumerator pEnum = GetEnumerator();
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
        private DatabaseProviderDataTypeHistoriesEnumerator GetEnumerator()
        {
            return new DatabaseProviderDataTypeHistoriesEnumerator(m_diction.GetEnumerator());
        }
        public DatabaseProviderDataTypeHistory this[System.DateTime Index]
        {
		    get	
		    { 
                return TimeStamp(Index); 
            }
        }
        /// <summary>
        /// Gives the first record whose StampTime exactly equals the argument, or null.
        /// </summary>
        private DatabaseProviderDataTypeHistory TimeStamp(System.DateTime TimeStamp)
        {
            DatabaseProviderDataTypeHistory entry = null;
            DatabaseProviderDataTypeHistoriesEnumerator pEnum = GetEnumerator();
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
        /// Linear scan that compares StampVersion; null when no record matches.
        /// </summary>
        public DatabaseProviderDataTypeHistory GetHistoryByVersion(int Version)
        {
            DatabaseProviderDataTypeHistory entry = null;
            DatabaseProviderDataTypeHistoriesEnumerator pEnum = GetEnumerator();
            while (pEnum.MoveNext())
            {
                entry = pEnum.Current;
                if (entry.StampVersion == Version)
                { return entry; }
            }
            return null;
        }
        /// <summary>
        /// RefreshStamp must populate the record before AddMemberToCollection reads its
        /// StampVersion as the dictionary key.
        /// </summary>
        protected internal DatabaseProviderDataTypeHistory CreateMember(DataRow dr)
        { 
            DatabaseProviderDataTypeHistory newObj = m_Root.Factory.CreateDatabaseProviderDataTypeHistory(m_Root, m_Parent);
            if (newObj != null)
            {
                newObj.RefreshStamp(dr);
            }
            return newObj;
        }
        public class DatabaseProviderDataTypeHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public DatabaseProviderDataTypeHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public DatabaseProviderDataTypeHistory Current
            {
                get
                {
                    object temp = baseEnumerator.Current;
                    return (DatabaseProviderDataTypeHistory)((System.Collections.DictionaryEntry)temp).Value;
                }
            }
            public void Reset() { baseEnumerator.Reset(); }
        }

    }
}
