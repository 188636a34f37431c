/*
 * Holds the in-memory state of one repository object and drives its workflow against the data
 * store reached through the root. Status bits, validity, change and staleness flags live in fields
 * that Refresh fills from a stored row, and OnAccess calls Refresh when the object is invalid or
 * marked out of date. Checkout must come before Update, Checkin, Delete and Undelete, except for
 * new objects, which already count as checked out. Update builds a value array from the type's
 * schema and writes it, and Checkin writes pending data, stores the check-in and resets the
 * status. Delete and Undelete flip the deleted bit and tell the parent collection.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.ServerAPI.Database;

namespace FendeZo
{
    /// <summary>
    /// Base class of every data object of the COM tree: one row of the object type's table, with
    /// workflow status (new, checked out, deleted), change tracking, lazy refresh from the
    /// repository and Checkout / Update / Checkin.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true)]
    [Description("This is the base class for each type of data object within this tree.")]
    public abstract class DataObjectBase : ITreeBase
    {
        /// <summary>
        /// Marks the column names in where clauses of the collections; the data object puts the
        /// table in its place.
        /// </summary>
        protected internal const string WC_PREFIX = "@@";

        /// <summary>
        /// Collection holding this object; may be null, and then Delete, Undelete and Checkin skip
        /// notifying it.
        /// </summary>
        internal DataCollectionBase m_Parent;
        /// <summary>
        /// Null until SetRoot is called; while it is null, Data throws NotLoggedInException.
        /// </summary>
        private Root m_Root;
        private readonly bool m_ReadOnly;
        /// <summary>
        /// Flag set combined with | and cleared with &amp;~; it starts as Confirmed.
        /// </summary>
        private EObjectStatus m_Status = EObjectStatus.Confirmed;
        private bool m_IsValid;
        private bool m_Changed;
        /// <summary>
        /// Until PostInitialize, SetChanged is ignored and CanChange allows everything, so loading
        /// values does not mark the object changed.
        /// </summary>
        private bool m_Initialized;
        /// <summary>
        /// Set by ForceRefresh and cleared by Refresh(DataRow); OnAccess reloads while it is set.
        /// </summary>
        private bool m_OutOfDate;
        /// <summary>
        /// One-shot flag; IsAvailableInDatabase reads it and clears it.
        /// </summary>
        private bool m_Refreshed;
        private bool m_LazyLoaded;
        /// <summary>
        /// False for objects created locally until Update writes them; Delete writes status only
        /// when true, and Checkin calls Update when false.
        /// </summary>
        private bool m_InDatabase;
        private int m_StampVersion;

        protected internal DataObjectBase(DataCollectionBase Parent, bool ReadOnly)
        {
            m_Parent = Parent;
            m_ReadOnly = ReadOnly;
        }

        #region overridden by every object type
        [ComVisible(false)]
        public abstract Guid Identification();
        internal abstract void Identification(Guid ID);
        internal abstract string IdentificationColumn();
        [ComVisible(false)]
        public abstract string IdentificationName();
        [ComVisible(false)]
        public abstract string ObjectType();
        internal abstract bool IsSsoMember();
        internal abstract bool MultipleParentType();
        internal abstract void RefreshMember(DataRow dr);
        protected abstract void UpdateMember(DataTable dt, ref object[] arr);

        protected virtual bool MakeNameUnique() { return false; }
        protected virtual void LoadLazy(DataRow dr, bool refresh) { }
        protected virtual void RefreshCollections() { }
        protected virtual void UpdateProperties() { }
        internal virtual bool CheckoutEnabled() { return true; }

        /// <summary>
        /// The base version writes only this object, and only when it is valid and checked out;
        /// otherwise it reports success without writing.
        /// </summary>
        internal virtual bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid && IsCheckedout)
                return Update(throwException);
            return true;
        }

        /// <summary>
        /// Status goes back to Confirmed, so IsNew is false and the next OnAccess reloads the
        /// object, because m_IsValid is now false.
        /// </summary>
        protected internal virtual void Clear()
        {
            m_IsValid = false;
            m_Changed = false;
            m_LazyLoaded = false;
            m_Status = EObjectStatus.Confirmed;
        }
        #endregion

        #region root
        /// <summary>The root of the tree this object belongs to.</summary>
        public Root Root
        {
            [DispId(200000)]
            get { return m_Root; }
        }

        internal void SetRoot(Root root)
        {
            m_Root = root;
        }

        private IDWCoreDataObject Data
        {
            get
            {
                // SSO members go through SsoData, others through Data; a null root or a null store
                // both raise NotLoggedInException.
                IDWCoreDataObject data = m_Root == null ? null : (IsSsoMember() ? m_Root.SsoData : m_Root.Data);
                if (data == null)
                    throw new NotLoggedInException();
                return data;
            }
        }
        #endregion

        #region status
        public bool IsReadOnly { [DispId(200001)] get { return m_ReadOnly; } }
        public bool IsValid { [DispId(200002)] get { return m_IsValid; } }
        public bool IsNew { [DispId(200003)] get { return (m_Status & EObjectStatus.New) != 0; } }
        /// <summary>
        /// A status of New alone makes this true, so a freshly created object can be changed and
        /// written without Checkout.
        /// </summary>
        public bool IsCheckedout { [DispId(200004)] get { return (m_Status & (EObjectStatus.CheckedOut | EObjectStatus.New)) != 0; } }
        public bool IsDeleted { [DispId(200005)] get { return (m_Status & EObjectStatus.Deleted) != 0; } }
        public bool IsChanged { [DispId(200006)] get { return m_Changed; } }
        public bool IsOutOfDate { [DispId(200007)] get { return m_OutOfDate; } }
        public int StampVersion { [DispId(200008)] get { return m_StampVersion; } }

        [ComVisible(false)]
        public EObjectStatus Status
        {
            get { return m_Status; }
        }

        internal void InitStatus(EObjectStatus status, bool local)
        {
            // The Initializing bit is stripped; a local object is valid at once but has no row in
            // the database yet.
            m_Status = status & ~EObjectStatus.Initializing;
            if (local)
            {
                m_IsValid = true;
                m_InDatabase = false;
            }
            else
                m_InDatabase = true;
        }

        internal void PostInitialize()
        {
            m_Initialized = true;
            // A new object starts out changed because it has never been written.
            m_Changed = IsNew;
        }

        protected void SetChanged()
        {
            if (m_Initialized)
                m_Changed = true;
        }

        /// <summary>The object may be changed when it is writable and new or checked out.</summary>
        protected internal bool CanChange(bool throwException)
        {
            // Before PostInitialize every change is allowed; after it the read-only check comes
            // before the checkout check.
            if (!m_Initialized)
                return true;
            if (m_ReadOnly)
            {
                if (throwException)
                    throw new CollectionIsReadOnlyException(ObjectType(), Identification());
                return false;
            }
            if (!IsCheckedout)
            {
                if (throwException)
                    throw new MemberIsNotCheckedOutException(ObjectType(), Identification());
                return false;
            }
            return true;
        }

        internal bool LazyLoaded()
        {
            return m_LazyLoaded;
        }

        internal void Refreshed()
        {
            m_Refreshed = true;
        }

        internal bool IsAvailableInDatabase()
        {
            // True when a refresh was recorded since the last call or the object was never stored;
            // the flag is reset, so a second call on a stored object returns false until Refreshed
            // runs again.
            bool ret = m_Refreshed || !m_InDatabase;
            m_Refreshed = false;
            return ret;
        }
        #endregion

        #region loading
        protected void OnAccess()
        {
            // New objects have no row to read, and the reload is skipped rather than throwing when
            // the root or its Data is null.
            if ((!m_IsValid || m_OutOfDate) && !IsNew && m_Root != null && m_Root.Data != null)
                Refresh(true);
        }

        [ComVisible(false)]
        public void ForceRefresh()
        {
            // Only marks the object; the reload happens at the next OnAccess.
            m_OutOfDate = true;
        }

        internal void Refresh(DataRow dr)
        {
            RefreshMember(dr);
            DataColumnCollection cols = dr.Table.Columns;
            // Stamp columns are optional; a missing column or DBNull keeps the current value,
            // otherwise the stored int replaces the whole status.
            if (cols.Contains("StampStatus") && !(dr["StampStatus"] is DBNull))
                m_Status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
            if (cols.Contains("StampVersion") && !(dr["StampVersion"] is DBNull))
                m_StampVersion = Convert.ToInt32(dr["StampVersion"]);
            m_IsValid = true;
            m_OutOfDate = false;
            m_InDatabase = true;
        }

        /// <summary>Reads the object anew from the repository.</summary>
        [DispId(200010)]
        [Description("Gets member data from repository/database anew.")]
        public bool Refresh(bool throwException)
        {
            try
            {
                // A new object has no stored row, so there is nothing to read and the call reports
                // success.
                if (IsNew)
                    return true;
                DataTable dt = Data.SelectObject(ObjectType(), IdentificationColumn(), Identification());
                // An empty result becomes an exception, which the catch below wraps in
                // COMTreeException or turns into false.
                if (dt.Rows.Count == 0)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), Identification());
                Refresh(dt.Rows[0]);
                // Runs after the row is applied, so the collections are refreshed against current
                // member values.
                RefreshCollections();
                return true;
            }
            catch (Exception ex)
            {
                if (throwException)
                    throw new COMTreeException(ex);
                return false;
            }
        }

        /// <summary>Loads the lazily loaded members.</summary>
        internal void LoadLazyProperties(bool refresh)
        {
            // When no row is found, m_LazyLoaded stays false and the next call queries again.
            if (IsNew || (m_LazyLoaded && !refresh))
                return;
            DataTable dt = Data.SelectObject(ObjectType(), IdentificationColumn(), Identification());
            if (dt.Rows.Count > 0)
            {
                LoadLazy(dt.Rows[0], refresh);
                m_LazyLoaded = true;
            }
        }
        #endregion

        #region workflow
        [DispId(200011)]
        [Description("Checks the object out, so that it may be changed.")]
        public bool Checkout(bool throwException)
        {
            try
            {
                // The read-only check comes first, so a read-only object fails even if its status
                // says it is checked out.
                if (m_ReadOnly)
                    throw new CollectionIsReadOnlyException(ObjectType(), Identification());
                if (IsCheckedout)
                    return true;
                // Reloads a stale object first; Refresh may replace m_Status from StampStatus, and
                // the checked-out bit is added to that fresh value.
                OnAccess();
                m_Status |= EObjectStatus.CheckedOut;
                // The new status is written to the store immediately, not at Update.
                Data.SetStatus(ObjectType(), IdentificationColumn(), Identification(), m_Status);
                return true;
            }
            catch (Exception ex)
            {
                if (throwException)
                    throw new COMTreeException(ex);
                return false;
            }
        }

        [DispId(200012)]
        [Description("Writes the object to the repository.")]
        public bool Update(bool throwException)
        {
            try
            {
                if (!IsCheckedout)
                    throw new MemberIsNotCheckedOutException(ObjectType(), Identification());
                // Loads lazy members first, so their values are in memory before UpdateMember
                // builds the row.
                if (!m_LazyLoaded)
                    LoadLazyProperties(false);
                DataTable dt = Data.SelectSchema(ObjectType());
                // One slot per schema column; UpdateMember fills them, then the stamp columns are
                // overwritten. For example, with StampStatus at index 3 of five columns, arr[3]
                // receives (int)m_Status.
                object[] arr = new object[dt.Columns.Count];
                UpdateMember(dt, ref arr);
                int i = dt.Columns.IndexOf("StampStatus");
                if (i >= 0) arr[i] = (int)m_Status;
                i = dt.Columns.IndexOf("StampVersion");
                if (i >= 0) arr[i] = m_StampVersion;
                i = dt.Columns.IndexOf("StampTime");
                // The time is local time taken at the moment of writing.
                if (i >= 0) arr[i] = DateTime.Now;
                Data.WriteObject(ObjectType(), dt, arr, IdentificationColumn(), Identification());
                UpdateProperties();
                m_InDatabase = true;
                m_Changed = false;
                // Records a change time for the object type in the root cache; m_Root cannot be
                // null here, because Data already succeeded.
                m_Root.Cache.ObjectTypeSetTime(ObjectType());
                return true;
            }
            catch (Exception ex)
            {
                if (throwException)
                    throw new COMTreeException(ex);
                return false;
            }
        }

        [DispId(200013)]
        [Description("Writes the object and checks it in; the version is kept in the history.")]
        public bool Checkin(bool throwException)
        {
            try
            {
                if (!IsCheckedout)
                    throw new MemberIsNotCheckedOutException(ObjectType(), Identification());
                // Passes throwException as true, so any failure throws and reaches the catch
                // below; then an object that was never stored is written once more.
                if (!UpdateWithChildCollections(true, true))
                    return false;
                if (!m_InDatabase && !Update(true))
                    return false;
                // The store returns the new version number, which replaces the cached one.
                m_StampVersion = Data.Checkin(ObjectType(), IdentificationColumn(), Identification());
                // A deleted object is removed from its parent with true, and its status becomes
                // just Deleted; otherwise the CheckedOut and New bits are dropped.
                if (IsDeleted)
                {
                    if (m_Parent != null)
                        m_Parent.Terminate(Identification(), true);
                    m_Status = EObjectStatus.Deleted;
                }
                else
                    m_Status = EObjectStatus.Confirmed;
                m_Root.Cache.ObjectTypeSetTime(ObjectType());
                return true;
            }
            catch (Exception ex)
            {
                if (throwException)
                    throw new COMTreeException(ex);
                return false;
            }
        }

        [DispId(200014)]
        [Description("Marks the object deleted; it goes to its collection's trashcan.")]
        public bool Delete()
        {
            // Unlike the other workflow calls, these exceptions are not wrapped in
            // COMTreeException.
            if (IsDeleted)
                throw new MemberAlreadyDeletedException(ObjectType(), Identification());
            CanChange(true);
            m_Status |= EObjectStatus.Deleted;
            // An object that was never written has no row to flag.
            if (m_InDatabase)
                Data.SetStatus(ObjectType(), IdentificationColumn(), Identification(), m_Status);
            if (m_Parent != null)
                m_Parent.Terminate(Identification(), false);
            return true;
        }

        [DispId(200015)]
        [Description("Takes a deleted, not yet checked in object back out of the trashcan.")]
        public bool Undelete()
        {
            // Returns false instead of throwing when the object is not deleted or not checked out.
            if (!IsDeleted || !IsCheckedout)
                return false;
            // The collection takes back only a member that is still marked deleted.
            if (m_Parent != null)
                m_Parent.Undelete(Identification());
            m_Status &= ~EObjectStatus.Deleted;
            Data.SetStatus(ObjectType(), IdentificationColumn(), Identification(), m_Status);
            return true;
        }
        #endregion
    }
}
