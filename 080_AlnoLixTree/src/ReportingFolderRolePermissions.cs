/*
 * Exposes the role permissions of a reporting folder as a Guid-keyed collection, plus a separate
 * version-keyed list of their stored histories. ReportingFolderRolePermissions builds members from
 * data rows through the root's factory in CreateMember and creates new ones in Add. Members can be
 * reached by key or by position, and RummageTrashcan offers deleted ones by building a detached
 * read-only collection whose results are cached in the trash can. The key indexer, GetEnumerator
 * and RummageTrashcan call CheckTimeStamp and then OnAccess before reading the inner dictionary.
 * ReportingFolderRolePermissionHistories needs Init with a root and parent. Init loads history
 * rows once and keys each entry by its StampVersion, and later lookups scan the loaded entries.
 */
using System;
using System.Collections;

using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Utilities;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ReportingFolderRolePermissions : DataCollectionBase
    {
        #region Constructors

        protected internal ReportingFolderRolePermissions(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        #endregion Constructors

        #region Index and Enumerator

        /// <summary>
        /// Looks a member up by its Guid; a miss returns null unless the root's
        /// IndexerThrowsException setting asks for an exception instead.
        /// </summary>
        public ReportingFolderRolePermission this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if (obj == null && this.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (ReportingFolderRolePermission)obj;
            }
        }
        /// <summary>
        /// Returns the member at a zero-based position, or null when the position is past the end.
        /// </summary>
        public ReportingFolderRolePermission this[int Index]
        {
            get
            {
                int index = -1;
                ReportingFolderRolePermission member = null;

                // Without an order list, the position is counted along the enumerator, so each
                // call walks from the start; a negative Index never matches and gives null.
                if (m_orderlist == null)
                {
                    ReportingFolderRolePermissionsEnumerator enumerator = GetEnumerator();

                    while (enumerator.MoveNext())
                    {
                        index++;
                        member = enumerator.Current;

                        if (index == Index)
                        {
                            return member;
                        }
                    }
                }
                else
                {
                    // m_orderlist maps positions to Guids; when the requested position lies beyond
                    // it, every dictionary member not yet listed is appended at the next free
                    // position. Example: with two listed and a third member in the dictionary,
                    // Index 2 appends that member at position 2 and returns it.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase obj = (DataObjectBase)entry.Value;
                            Guid key = obj.Identification();

                            if (!m_orderlist.ContainsValue(key))
                            {
                                m_orderlist.Add(m_orderlist.Count, obj.Identification());
                            }
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        Guid key = m_orderlist[Index];
                        // Goes through the Guid indexer, so the timestamp check and access hook
                        // run, and a missing member may throw under IndexerThrowsException.
                        return this[key];
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// Wraps the base dictionary enumerator so that Current yields typed members instead of
        /// DictionaryEntry values.
        /// </summary>
        public ReportingFolderRolePermissionsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();

            return new ReportingFolderRolePermissionsEnumerator(base.GetEnumerator());
        }

        #endregion Index and Enumerator

        #region Deleted Members

        /// <summary>
        /// Returns the deleted members as a separate read-only, parentless collection flagged as
        /// trash and sharing this root and where clause, or null when there are none.
        /// </summary>
        public ReportingFolderRolePermissions RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();

            ReportingFolderRolePermissions collection = new ReportingFolderRolePermissions(null, true);
            collection.m_isTrash = true;
            collection.Root(this.Root());
            collection.m_WhereClause = this.m_WhereClause;

            // Null entries in the trash can are skipped.
            foreach (DictionaryEntry kvp in m_trashcan)
            {
                ReportingFolderRolePermission member = (ReportingFolderRolePermission)kvp.Value;

                if (member != null)
                {
                    collection.m_diction.Add(member.Identification(), member);
                }
            }

            // Only when the cache yields nothing is the trash collection refreshed from the data
            // source; each loaded member is stored back into m_trashcan so a later call can be
            // served from it. Failures are logged and leave the collection empty, which ends in
            // null.
            if (collection.Count == 0)
            {
                try
                {
                    collection.Refresh(true);

                    foreach (DataObjectBase deleted in collection)
                    {
                        m_trashcan[deleted.Identification()] = deleted;
                    }
                }
                catch (Exception ex)
                {
                    LOG.WriteError(ex);
                }
            }

            if (collection.Count == 0)
            {
                return null;
            }
            else
            {
                return collection;
            }
        }

        #endregion Deleted Members

        #region Nonpublic Members


        public override string ObjectType() { return "ReportingObjectRolePermission"; }
        internal override string IdentificationColumn() { return "ID"; }
        internal override bool IsSsoMember() { return false; }
        internal override bool MultipleParentType() { return true; }
        internal override bool CheckoutEnabled() { return true; }

        /// <summary>
        /// Turns one data row into a member: the Guid comes from the ID column, the factory
        /// supplies the object, and the row's StampStatus sets its status. A non-Guid ID value
        /// throws before the try block is reached.
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ReportingFolderRolePermission member = Root().Factory.CreateReportingFolderRolePermission(id, this, IsReadOnly);

            if (member != null)
            {
                // The previous code - if (!member.IsValid) {member.Refresh(dr); } will be invalid if two different users work with the same object.
                // Let us imagine that user[A] already has this object, and someone changed it.
                // When user[B] gets the same object - by default, we'll just return already loaded object from cash,
                // and all actions connected with initialization of type, time etc. will produce the wrong result.

                if (!member.IsValid && !member.IsCheckedout)
                {
                    // Only members that are neither valid nor checked out take the row's values,
                    // so a checked-out member keeps its current state.
                    member.Refresh(dr);
                }
            }

            // A missing or non-numeric StampStatus, or a null member from the factory, falls into
            // the empty catch and skips status setup and PostInitialize; the member, or null, is
            // still returned.
            try
            {
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                member.InitStatus(status, false);
                member.PostInitialize();
            }
            catch (Exception)
            {
            }

            return member;
        }

        #endregion Nonpublic Members

        #region Add Members

        public ReportingFolderRolePermission Add()
        {
            return Add(Guid.NewGuid());
        }

        /// <summary>
        /// Creates a member with the given Guid, marks it New, links it to the parent when that
        /// parent is a ReportingFolder, and adds it. A read-only collection throws instead, and a
        /// null from the factory returns null without adding anything.
        /// </summary>
        public ReportingFolderRolePermission Add(Guid id)
        {
            OnAccess();
            ReportingFolderRolePermission member = null;

            if (!IsReadOnly)
            {
                member = Root().Factory.CreateReportingFolderRolePermission(id, this, IsReadOnly);
                if (member != null)
                {
                    member.InitStatus(EObjectStatus.New, true);

                    // The folder link is set before PostInitialize, so that call runs with the
                    // folder already assigned.
                    if (m_Parent is ReportingFolder)
                        member.ReportingFolder = (ReportingFolder)m_Parent;

                    member.PostInitialize();
                    AddMemberToCollection(member);
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }

            return member;
        }
        #endregion Add Members

        #region Enumerator
        /// <summary>
        /// Typed wrapper over the dictionary enumerator; Current casts each entry's value, so
        /// MoveNext must have returned true first.
        /// </summary>
        public class ReportingFolderRolePermissionsEnumerator
        {
            private IEnumerator baseEnumerator;
            public ReportingFolderRolePermissionsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ReportingFolderRolePermission Current
            {
                get
                {
                    DictionaryEntry dicten = (DictionaryEntry)baseEnumerator.Current;
                    return (ReportingFolderRolePermission)dicten.Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion Enumerator
    }

    /// <summary>
    /// Holds the stored history entries of one parent object, keyed by StampVersion and filled from
    /// the data source by Init.
    /// </summary>
    public class ReportingFolderRolePermissionHistories : System.Collections.DictionaryBase
    {
        #region Constructors

        /// <summary>
        /// Points at this instance as IDictionary, so Contains and Add go through DictionaryBase's
        /// inner hashtable.
        /// </summary>
        private System.Collections.IDictionary m_diction;

        internal ReportingFolderRolePermissionHistories()
        {
            m_diction = this;
        }

        #endregion Constructors

        #region Public Properties

        public bool Contains(System.Int64 key)
        {
            return m_diction.Contains(key);
        }

        /// <summary>
        /// Removes nothing: it hides DictionaryBase.Clear for callers holding this type, so loaded
        /// entries stay and a later Init will not reload.
        /// </summary>
        public void Clear() { }

        #endregion Public Properties

        #region Initializing and Operations

        private Root m_Root;
        private AlnoLix.Tree.DataObjectBase m_Parent;

        /// <summary>
        /// Stores the root and, when non-null, the parent, then loads members only if the
        /// collection is still empty. A null parent keeps the previous one, and a first load
        /// without any parent fails.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
                m_Parent = Parent;
            InitializeCollection();
        }


        protected virtual bool InitializeCollection()
        {
            if (Count == 0)
            {
                GetMembers();
                return true;
            }
            else
                return false;
        }

        private void GetMembers()
        {
            try
            {
                // Queries history IDs by the parent's object type and its Guid as an upper-case
                // string.
                System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    // Null results from CreateMember are skipped; two rows with the same
                    // StampVersion make Add throw, which ends the load with the earlier rows kept.
                    ReportingFolderRolePermissionHistory member = CreateMember(dr);
                    if (member != null)
                        AddMemberToCollection(member);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        internal void AddMemberToCollection(ReportingFolderRolePermissionHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }

        #endregion Initializing and Operations

        #region Index and Enumerator

        /// <summary>
        /// Positional lookup by counting along the enumerator. Positions follow hashtable
        /// enumeration order, which is not tied to StampVersion, and an out-of-range index gives
        /// null.
        /// </summary>
        public ReportingFolderRolePermissionHistory this[int index]
        {
            get
            {
                int i = -1;
                ReportingFolderRolePermissionHistory member = null;
                ReportingFolderRolePermissionHistoriesEnumerator enumerator = GetEnumerator();

                while (enumerator.MoveNext())
                {
                    i++;
                    member = enumerator.Current;

                    if (i == index)
                    {
                        return member;
                    }
                }

                return null;
            }
        }

        private ReportingFolderRolePermissionHistoriesEnumerator GetEnumerator()
        {
            return new ReportingFolderRolePermissionHistoriesEnumerator(base.GetEnumerator());
        }

        #endregion Index and Enumerator

        #region TimeStamp History

        public ReportingFolderRolePermissionHistory this[DateTime Index]
        {
            get { return TimeStamp(Index); }
        }

        /// <summary>
        /// Linear scan that returns the first entry whose StampTime equals the given value exactly,
        /// or null.
        /// </summary>
        private ReportingFolderRolePermissionHistory TimeStamp(DateTime TimeStamp)
        {
            ReportingFolderRolePermissionHistory member = null;
            ReportingFolderRolePermissionHistoriesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                if (member != null)
                {
                    if (member.StampTime.Equals(TimeStamp))
                    {
                        return member;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Scans the entries for a matching StampVersion instead of using the key lookup, and
        /// returns null when none matches.
        /// </summary>
        public ReportingFolderRolePermissionHistory GetHistoryByVersion(int Version)
        {
            ReportingFolderRolePermissionHistory member = null;
            ReportingFolderRolePermissionHistoriesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                if (member.StampVersion == Version)
                {
                    return member;
                }
            }

            return null;
        }

        #endregion TimeStamp History

        #region Private Member Functions

        /// <summary>
        /// Asks the factory for a history object bound to the root and parent, then fills it from
        /// the row's stamp data.
        /// </summary>
        protected internal ReportingFolderRolePermissionHistory CreateMember(System.Data.DataRow dr)
        {
            ReportingFolderRolePermissionHistory member = m_Root.Factory.CreateReportingFolderRolePermissionHistory(m_Root, m_Parent);
            if (member != null)
            {
                member.RefreshStamp(dr);
            }

            return member;
        }
        #endregion Private Member Functions

        #region Enumerator
        /// <summary>
        /// Same typed wrapper as the permissions enumerator, yielding history entries.
        /// </summary>
        public class ReportingFolderRolePermissionHistoriesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;
            public ReportingFolderRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ReportingFolderRolePermissionHistory Current
            {
                get
                {
                    DictionaryEntry dicten = (DictionaryEntry)baseEnumerator.Current;
                    return (ReportingFolderRolePermissionHistory)dicten.Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion Enumerator
    }
}
