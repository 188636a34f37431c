using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using System.Security.Permissions;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
namespace FendeZo
{
    /// <summary>
    /// This is the base class for each type of data collection within this tree.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual),
    Guid("8C449361-DBBE-4be5-9D6A-F2D1B3B70E9F")]
    [DescriptionAttribute("This is the base class for each type of data collection within this tree. "),
    ComVisible(true)]
    public abstract class DataCollectionBase : ITreeBase, IEnumerable
    {
        /// <summary>
        /// Members keyed by their Guid identification; values are DataObjectBase instances.
        /// Enumeration order of the Hashtable is not defined, so index-based lookups depend on it.
        /// </summary>
        internal Hashtable m_Collection = new Hashtable();
        /// <summary>
        /// Holds members terminated while checked out, keyed by Guid, so they can be restored by
        /// Undelete until the trashcan is cleared.
        /// </summary>
        internal SortedList m_trashcan = new SortedList();
        private string      m_WhereClause = string.Empty;
        /// <summary>
        /// Set only on the temporary collections built by Trashcan; makes Refresh read deleted
        /// objects and makes CheckTimeStamp skip the refresh.
        /// </summary>
        internal bool       m_isTrash;
        private bool        m_ReadOnly;
        /// <summary>
        /// Only written for multiple-parent types; compared against the cache to decide whether a
        /// refresh is due.
        /// </summary>
        private DateTime    m_TimeStamp;
        internal DataObjectBase m_Parent;
        /// <summary>
        /// Set by ForceRefresh and cleared only by a successful Refresh; OnAccess uses it to
        /// refresh lazily.
        /// </summary>
        private bool        m_OutOfDate;
        private Guid        m_ID;
        private Root  m_Root;
        #region constructors
        public DataCollectionBase(DataObjectBase Parent, bool ReadOnly)
        {
            m_Parent = Parent;
            m_ReadOnly = ReadOnly;
        }
        #endregion

        #region public abstract declarations
        /// <summary>
        /// Each object type needs to instatiate this method, including
        /// the type description of the data objects already.
        /// </summary>
        /// <returns>The type description of this object</returns>
        [ComVisible(false)]
        public abstract string ObjectType();

        /// <summary>
        /// Each data collection needs to instantiate this method to create
        /// a datatable from the information in the datarow.
        /// Please use the class factories for creation.
        /// </summary>
        /// <param name="dr">Datarow of the new datatable type</param>
        /// <returns>the newly created datatable of the corresponding type</returns>
        // with protected internal access
        protected internal abstract DataObjectBase CreateMember(DataRow dr);

        /// <summary>
        /// Returns the name of the identification column - corresponds with IDRelation, IDTypeDefinition,
        /// IDPropertyDefinition, IDCustomUser etc, see Tables-Help of the TORVODEX-DWC-Server product.
        /// </summary>
        /// <returns></returns>
        internal abstract string IdentificationColumn();
        /// <summary>
        /// This collection collects object types with multiple parents
        /// </summary>
        /// <returns></returns>
        internal abstract bool MultipleParentType();
        internal abstract bool CheckoutEnabled();
        internal abstract bool IsSsoMember();
        #endregion

        #region public properties
        /// <summary>
        /// Undocumented.
        /// </summary>
        public Root Root
        {
            // with public access
            [DispId(300000)]
            [Description("Root reference")]
            get { return m_Root;}
        }
        /// <summary>
        /// Undocumented
        /// </summary>
        /// <returns></returns>
        [ComVisible(false)]
        public Guid Identification()
        {
            return m_ID;
        }

        /// <summary>
        /// Must be called before any loading, since GetMembers and Refresh read the data objects
        /// through Root.
        /// </summary>
        internal void SetRoot(Root root)
        {
            m_Root = root;
        }
        internal void Identification(Guid ID)
        {

            m_ID = ID;
        }
        /// <summary>
        /// Returns an enumerator for C# clients.
        /// </summary>
        /// <returns></returns>
        [DispId(-4)]
        public IEnumerator GetEnumerator()
        {
            return m_Collection.Values.GetEnumerator();
        }

        /// <summary>
        /// Gets the number of elements contained in this DataCollectionBase instance.
        /// </summary>
        public int Count
        {
            [DispId(300001)]
            [Description("Gets the number of elements contained in this DataCollectionBase instance.")]
            get
            {
                try
                {
                    // Refreshes first when out of date, so the count reflects the database rather
                    // than a stale cache.
                    OnAccess();
                    return m_Collection.Count;
                }
                catch(Exception ex)
                {
                    // Every failure reaches COM clients wrapped as COMTreeException.
                    throw new COMTreeException(ex);
                }
            }
        }
        /// <summary>
        /// If a collection is out of date a refresh is needed.
        /// The refresh will be automatically done by the OnAccess() method.
        /// </summary>
        public bool IsOutOfDate
        {
            // with public access
            [DispId(300002)]
            [Description("If collection is out of date a refresh is needed. The refresh will be automatically done by the OnAccess() method.")]
            get {return m_OutOfDate;}
        }
        /// <summary>
        /// Returns true if this collection is read-only, false if it is writable.
        /// </summary>
        public bool IsReadOnly
        {
            // with public access
            [Description("Returns true if this collection is read-only, false if it is writable.")]
            [DispId(300003)]
            get {return m_ReadOnly;}
        }
        #endregion
        #region protected properties

        /// <summary>
        /// WhereClause for the parent relation.
        /// </summary>
        protected internal virtual string WhereClause
        {
            get {return m_WhereClause;}
            set {m_WhereClause = value;}
        }

        #endregion

        #region public methods

        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        // with public access
        [Description("Tests if the member with the Guid/Key key is contained in this collection.")]
        [DispId(300004)]
        public bool Contains(string key) {
            // A key that is not in Guid format makes the Guid constructor throw a FormatException
            // instead of returning false.
            return m_Collection.Contains(new Guid(key));
        }
        internal bool Contains(Guid key)
        {
            return m_Collection.Contains (key);
        }
        /// <summary>
        /// This method is called when a collection is about to be initialized.
        /// It does not refresh it. Subsequent calls are ignored, only the first one does something.
        /// </summary>
        /// <param name="ParentWhereClause"></param>
        // with public access
        [ComVisible(false)]
        public void Init(string ParentWhereClause)
        {
            try
            {
                // The clause is stored even when InitializeCollection does nothing, so a later
                // Refresh uses the newest clause.
                m_WhereClause = ParentWhereClause;
                
                InitializeCollection();
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }
        /// <summary>
        /// this method is used by Types.Init.
        /// </summary>
        protected virtual bool InitializeCollection()
        {
            // Only an empty collection is loaded; a second Init with a different clause does not
            // reload unless the collection was empty.
            if (this.m_Collection.Count == 0)
            {
                GetMembers();
                SetTimeStamp();
                return true;
            }
            else
            {
                return false;
            }
        }
        /// <summary>
        /// Undeletes a member in trahscan and puts it on member collection again.
        /// </summary>
        /// <param name="guid">unique id of the object</param>
        /// <returns>true if it worked</returns>
        protected internal bool Undelete(Guid guid)
        {
            if (guid != Guid.Empty)
            {
                // A Guid already present in the live collection is never overwritten by the
                // trashcan entry.
                if (m_Collection[guid] == null)
                {
                    // Assumes the Guid is in the trashcan; a missing entry makes the cast yield
                    // null and the property access throw NullReferenceException.
                    if (((DataObjectBase)m_trashcan[guid]).IsCheckedout &&
                        ((DataObjectBase)m_trashcan[guid]).IsDeleted )
                    {
                        // Restores only objects that are both checked out and marked deleted;
                        // anything else stays in the trashcan and false is returned.
                        m_Collection[guid] = (DataObjectBase)m_trashcan[guid];
                        m_trashcan.Remove(guid);
                        return true;
                    }
                }
            }
            return false;
        }
        #endregion

        #region private, internal methods

        /// <summary>
        /// This method starts the GetMembers of this collection. This can be overwritten in case
        /// of checking out objects and collections are acquired with postevents.
        /// </summary>
        private void GetMembers()
        {
            try
            {
                IDWCoreDataObject dataObj = null;
                // SSO object types are read through a separate data connection from the rest of
                // the repository.
                if (IsSsoMember())
                    dataObj = Root.SsoData;
                else
                    dataObj = Root.Data;

                // A null data object means no session exists for that connection.
                if (dataObj == null)
                    throw new NotLoggedInException();

                // get undeleted confirmed members
                DataTable dt = dataObj.SelectObjects(
                    ObjectType(), this.m_WhereClause, string.Empty, false);

                DataObjectBase newMember;
                foreach (DataRow dr in dt.Rows)
                {
                    // Rows for which CreateMember yields null are skipped rather than added.
                    newMember = CreateMember(dr);
                    if (newMember != null)
                        AddMemberToCollection(newMember);
                }

                // Runs after the confirmed members so the deleted objects are added to the same
                // collection and moved to the trashcan by AddMemberToCollection.
                GetDeletedMembers();
            }
            catch(Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Reads members from trashcan that were deleted during this session.
        /// </summary>
        private void GetDeletedMembers()
        {
            // if checkout is enabled get deleted objects also into trashcan collection
            // needed for the possibility to undo a deletion even if the session is terminated
            if (CheckoutEnabled())
            {
                // Unlike GetMembers, a missing data object here is not checked and fails on first
                // use.
                IDWCoreDataObject dataObj = null;
                if (IsSsoMember())
                    dataObj = Root.SsoData;
                else
                    dataObj = Root.Data;

                // get deleted members
                DataTable dt = dataObj.SelectCheckedOutObjects(
                    this.ObjectType(), ECheckoutType.eCOT_Check_Deleted,
                    this.m_WhereClause, false);

                DataObjectBase newMember;
                foreach (DataRow dr in dt.Rows)
                {
                    newMember = CreateMember(dr);
                    // AddMemberToCollection moves deleted objects straight into the trashcan
                    // through Terminate.
                    if (newMember != null)
                        AddMemberToCollection(newMember);
                }
            }
        }

        internal int CheckTimeStamp()
        {
            // Only collections of multiple-parent types follow cache timestamps; others refresh
            // only through ForceRefresh.
            if (MultipleParentType()
                && (this.Root.Cache.ObjectTypeIsTimeNewer(ObjectType(), m_TimeStamp))
                )
            {
                // Trashcan views are not refreshed here because their contents are managed by the
                // owning collection.
                if (m_isTrash == false)
                {
                    Refresh(false);
                    return 1;
                }
            }
            return 0;
        }

        internal void SetTimeStamp()
        {
            if (MultipleParentType())
            {
                // Local time is recorded; the cache comparison must use the same clock.
                this.m_TimeStamp = DateTime.Now;
            }
        }

        /// <summary>
        /// Undocumented.
        /// </summary>
        // with protected access
        protected void OnAccess()
        {
            // Refresh(true) so that a missing login or a database failure reaches the caller.
            if (IsOutOfDate)
                Refresh(true);
        }

        #endregion
        #region kept
        /// <summary>
        /// Undocumented.
        ///  </summary>
        // with public access
        [ComVisible(false)]
        public void ForceRefresh()
        {
            try
            {
                // The flag guards against repeated propagation: once out of date, children are not
                // walked again until a Refresh clears it.
                if (m_OutOfDate == false)
                {
                    m_OutOfDate = true;
                    foreach (DataObjectBase tb in this.m_Collection.Values)
                    {
                        // Marks each member as stale too, so member data is reloaded along with
                        // the collection.
                        tb.ForceRefresh();
                    }
                }
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }
        #endregion
        #region Refresh

        /// <summary>
        /// Gets member data from repository/database anew.
        /// </summary>
        /// <param name="throwException"></param>
        // with public access or global base
        [DispId(300005)]
        [Description("Gets member data from repository/database anew.")]
        public bool Refresh(bool throwException)
        {
            try
            {
                IDWCoreDataObject dataObj = null;
                if (IsSsoMember())
                    dataObj = Root.SsoData;
                else
                    dataObj = Root.Data;

                // With throwException false a missing login is reported only as a false return
                // value.
                if (dataObj == null)
                {
                    if (throwException)
                        throw new NotLoggedInException();
                    else
                        return false;
                }

                DataTable dt;
                // A trashcan view reads deleted checked-out objects instead of the confirmed ones.
                if (m_isTrash)
                {
                    // get deleted members
                    dt = dataObj.SelectCheckedOutObjects(
                        this.ObjectType(), ECheckoutType.eCOT_Check_Deleted,
                        this.m_WhereClause, false);
                }
                else
                {
                    // get undeleted confirmed members
                    dt = dataObj.SelectObjects(
                        this.ObjectType(), this.m_WhereClause, string.Empty, false);
                }

                DataObjectBase newMember = null;
                foreach (DataRow dr in dt.Rows)
                {
                    // verify if object exists
                    Guid memberGuid = DWConvertion.ToGuid(dr[IdentificationColumn()]);
                    // Existing members are updated in place so references held by COM clients stay
                    // valid.
                    newMember = (DataObjectBase)m_Collection[memberGuid];

                    // update member with latest information
                    if (newMember != null)
                    {
                        // Lazily loaded members reload themselves from the database instead of
                        // taking the row data.
                        if (newMember.LazyLoaded()) // LazyLoading should be used.
                            newMember.Refresh(true);
                        else
                            newMember.Refresh(dr);
                    }
                    else
                    {
                        // create new member
                        DataObjectBase Obj = this.CreateMember(dr);
                        if (Obj == null)
                            continue;
                        AddMemberToCollection(Obj);
                        newMember = Obj;
                    }
                    // Marks the member as seen in this pass; members not marked are later treated
                    // as gone from the database.
                    newMember.Refreshed();
                } // foreach

                // get checked out member data - corrections should happen here
                dt = dataObj.SelectCheckedOutObjects(
                    this.ObjectType(), ECheckoutType.eCOT_Check_Deleted,
                    this.m_WhereClause, false);

                foreach (DataRow dr in dt.Rows)
                {
                    Guid memberGuid = DWConvertion.ToGuid(dr[IdentificationColumn()]);
                    // Only objects already in the trashcan are updated; new deleted rows are not
                    // added here.
                    newMember = (DataObjectBase)m_trashcan[memberGuid];
                    if (newMember != null)
                    {
                        newMember.Refresh(dr);
                        newMember.Refreshed();
                    }
                }

                // delete member from collection copy for enumerator save collection
                object [] members = new Object[m_Collection.Count];
                // The entries are copied first because removing from a Hashtable while enumerating
                // it throws InvalidOperationException.
                this.m_Collection.CopyTo(members , 0);

                foreach ( DictionaryEntry dictitem in members )
                {
                    Guid key = (Guid)dictitem.Key;
                    DataObjectBase val = (DataObjectBase)m_Collection[key];
                    // Members not confirmed by this pass are dropped from the collection.
                    if ( val.IsAvailableInDatabase() == false )
                    {
                        m_Collection.Remove(val.Identification());
                    }
                }

                // delete members from trashcan copy for enumerator save collection
                members = new Object[m_trashcan.Count];
                // Same copy-before-remove rule for the trashcan SortedList.
                this.m_trashcan.CopyTo(members , 0);

                // delete members from trashcan collection which were deleted in  database
                // please point out that objectwise the corresponding tables only get cleared at checkin
                foreach ( DictionaryEntry dictitem in members )
                {
                    Guid key = (Guid)dictitem.Key;
                    DataObjectBase val = (DataObjectBase)m_trashcan[key];
                    if ( val.IsAvailableInDatabase() == false )
                    {
                        m_trashcan.Remove(val.Identification());
                    }
                }
                // The timestamp is set only after a full successful pass; a failure leaves the
                // collection still out of date.
                SetTimeStamp();

                m_OutOfDate=false;
                return true;
            }
            catch(Exception ex)
            {
                // With throwException false every failure is swallowed and false is returned,
                // leaving m_OutOfDate unchanged.
                if(throwException==true)
                    throw new COMTreeException(ex);
            }
            return false;
        }

        internal void AddMemberToCollection(DataObjectBase Obj)
        {
            // Hashtable.Add throws ArgumentException on a duplicate Guid, so callers must check
            // existence first.
            m_Collection.Add(Obj.Identification (), Obj);

            // Deleted objects are moved to the trashcan immediately; false keeps them there rather
            // than destroying them.
            if (Obj.IsDeleted == true)
                Terminate(Obj.Identification(),false);
        }

        /// <summary>
        /// Stops at the first member that fails, so later members are not updated.
        /// </summary>
        internal bool UpdateChilds(bool recursive, bool throwException)
        {
            foreach (DataObjectBase Obj in this.m_Collection.Values)
            {
                // Returns false as soon as one member reports failure.
                if (Obj.UpdateWithChildCollections(recursive,throwException)==false)
                    return false;
            }
            return true;
        }
        #endregion

        #region internal Terminate
        /// <summary>
        /// Terminates an existing member of the collection. The member is moved to the trashcan
        /// if it was already confirmed. If it is found in the trashcan, it is destroyed there.
        /// </summary>
        /// <param name="guid">unique id of the object</param>
        /// <param name="AlsoTrashCan">true when also the trashcan (TC) has to be considered</param>
        /// <returns></returns>
        // with protected internal access
        protected internal bool Terminate(Guid guid, bool AlsoTrashCan)
        {
            // Read-only collections refuse termination without an exception.
            if (m_ReadOnly)
                return false;

            if (guid == Guid.Empty)
                return false;

            try {
                DataObjectBase o = (DataObjectBase)m_Collection[guid];
                if (o != null)
                {
                    // New, never-saved objects are just discarded; there is nothing to restore
                    // from the database.
                    if (o.IsNew)
                    {
                        m_Collection.Remove(guid);
                    }
                    else
                    {
                        // Confirmed objects that are not checked out cannot be deleted and stay in
                        // the collection.
                        if (o.IsCheckedout == false)
                        {
                            return false; // when not checked out we dont terminate it at all!
                        }
                        else
                        {
                            // put into trash can
                            m_trashcan[guid] = o;
                            // remove it from collection
                            m_Collection.Remove(guid);
                        }
                    }
                }
                else
                {
                    // A Guid in neither collection yields null here, and the
                    // NullReferenceException from Clear sends control to the catch block.
                    DataObjectBase ot = (DataObjectBase)m_trashcan[guid];
                    m_trashcan.Remove(guid);
                    ot.Clear();
                }
            }
            catch (NullReferenceException)
            {
                // Reaching the catch with the Guid in the trashcan counts as success; only
                // AlsoTrashCan removes it.
                if (m_trashcan[guid] != null)
                {
                    if (AlsoTrashCan)
                        m_trashcan.Remove(guid);
                    return true;
                }

                // lazy load
                Refresh(false);
                if (m_Collection[guid] != null)
                    return Terminate(guid, AlsoTrashCan);
                else
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),guid);
            }
            return true;
        }
        #endregion
    }
}
