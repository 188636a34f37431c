namespace AlnoLix.Tree
{
    #region using
    
    using System;
    using System.Data;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using AlnoLix.ServerAPI;
    using AlnoLix.ServerAPI.Database;
    using System.Collections.Specialized;


    #endregion

    /// <summary>
    /// Represents an object class ApplicationBookingStoreAlias
    /// </summary>
    public class ApplicationBookingStoreAlias : DataObjectBase
    {
        #region "Constants"
        /// <summary>
        /// Name of the object class 'ApplicationBookingStoreAlias'
        /// </summary>
        internal const  string CLASSNAME            = "ApplicationBookingStoreAlias";

        /// <summary>
        /// ObjectType and ObjectName both return this name.
        /// </summary>
        internal const  string OBJECT_TYPE          = "ApplicationBookingStoreAlias";

        /// <summary>
        /// Specifies whether this class supports SSO authentification.
        /// </summary>
        internal const  bool OBJECTGROUP_SSO        = false;
        #endregion


        #region "MEMBERS"
		internal const string MEMBER_ID			= "ID";

		internal const string MEMBER_IDAPPLICATIONBOOKINGSTORE			= "IDApplicationBookingStore";

		internal const string MEMBER_IDPROJECTALIAS			= "IDProjectAlias";

		#endregion


        #region "CONSTANTS MEMBER_NAME"
        

		/// <summary>
		/// This property member name is used in LINQ queries.
		/// </summary>
		public static string Property_ID	{get {return MEMBER_ID;}}

		/// <summary>
		/// This property member name is used in LINQ queries.
		/// </summary>
		public static string Property_IDApplicationBookingStore	{get {return MEMBER_IDAPPLICATIONBOOKINGSTORE;}}

		/// <summary>
		/// This property member name is used in LINQ queries.
		/// </summary>
		public static string Property_IDProjectAlias	{get {return MEMBER_IDPROJECTALIAS;}}

		#endregion



		#region "private Members"
		private System.Guid	m_ID;
		private System.Guid	m_IDApplicationBookingStore;
		private System.Guid	m_IDProjectAlias;
		#endregion

        #region "Internal methods (implementing DataObjectBase)"

        /// <summary>
        /// Every persisted column is listed here; keep it in step with RefreshMember and
        /// UpdateMember.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection(){MEMBER_ID
				, MEMBER_IDAPPLICATIONBOOKINGSTORE
				, MEMBER_IDPROJECTALIAS
			};
        }

        /// <summary>
        /// Initializes class instance.
        /// </summary>
        /// <param name="Parent">Parent collection of this object instance.</param>
        /// <param name="ReadOnly">Reed-only instance.</param>
        protected internal ApplicationBookingStoreAlias(DataCollectionBase Parent, bool ReadOnly):base(Parent,ReadOnly)
        {

        }

        public override System.Guid Identification()
        {
            return m_ID;
        }

        /// <summary>
        /// Sets the key without CanChange or SetChanged.
        /// </summary>
        internal override void Identification(System.Guid ID)
        {
            m_ID = ID;
        }

        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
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
        /// The method returns the object identification name if the natural key
        /// or an empty string if it is not an natural key class.
        /// </summary>
        /// <returns>
        /// The method returns the object identification name if the natural key
        /// or an empty string if it is not an natural key class.
        /// </returns>
        public override string IdentificationName()
        {
            return string.Empty;
        }

        /// <summary>
        /// The method returns object type ("ApplicationBookingStoreAlias") for the object instance.
        /// </summary>
        /// <returns>
        /// The method returns "ApplicationBookingStoreAlias".
        /// </returns>
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }

		/// <summary>
		/// Get a name of the object class ("ApplicationBookingStoreAlias").
		/// </summary>
		/// <returns>
		/// Return value is "ApplicationBookingStoreAlias".
		/// </returns>
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }

        /// <summary>
        /// Refresh all collections in this object.
        /// </summary>
        protected override void RefreshCollections()
        {
            // An empty key means a stored object does not exist yet.
            if (this.Identification() == Guid.Empty)
                return;

        }

        /// <summary>
        /// Must be virtual, non-abstract.
        /// </summary>
        /// <returns></returns>
        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Both reference IDs are reset; m_ID is kept, so identity survives Clear.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();

            m_IDApplicationBookingStore = new System.Guid();
            m_IDProjectAlias = new System.Guid();
        }

        internal override bool SupportLazyLoading()
        {
            return false;
        }

        /// <summary>
        /// Reads values from the provided data row.
        /// Each value is written to its member variable.
        /// </summary>
        /// <param name="dr">
        /// Source data row.
        /// </param>
        internal override void RefreshMember(DataRow dr)
        {
			// ToString turns DBNull into an empty string before ToGuid sees it.
			m_ID = DWConvertion.ToGuid (dr[MEMBER_ID].ToString());
			m_IDApplicationBookingStore = DWConvertion.ToGuid (dr[MEMBER_IDAPPLICATIONBOOKINGSTORE].ToString());
			m_IDProjectAlias = DWConvertion.ToGuid (dr[MEMBER_IDPROJECTALIAS].ToString());
        }

        /// <summary>
        /// Update object data in the provided data row.
        /// Each member variable is written to its column.
        /// </summary>
        /// <param name="dr">
        /// Source data row.
        /// </param>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
			// Each column name must exist in dt; IndexOf returns -1 otherwise and the array write
			// throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGSTORE)] = m_IDApplicationBookingStore;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTALIAS)] = m_IDProjectAlias;
        }

        /// <summary>
        /// This method is called when member values are stored into
        /// the database and should be reset to unchanged state.
        /// </summary>
        protected override void UpdateMemberFinished()
        {
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            // No lazy members exist, as SupportLazyLoading returns false.
            if (!this.IsValid) return;

        }

        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }

        /// <summary>
        /// Update internal collections that are dependent on their
        /// parent.
        /// </summary>
        /// <param name="recursive">
        /// Specify whether to do update operation recursively.
        /// </param>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Only new or checked-out objects are saved; a failed Update returns false to the
            // caller.
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                        return false;
                }
            }
            return true;
        }
        #endregion

        #region "public properties"

        /// <summary>
        /// Gets ID.
        /// </summary>
        /// <value>The ID.</value>
        /// <remarks>
        /// <para>
        /// This member is database identifier of table ApplicationBookingStoreAliass.
        /// </para>
        /// <para>
        /// This member is database key unique identifier.
        /// </para>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public System.Guid ID
        {
            get { return m_ID;}
        }

        /// <summary>
        /// Gets Parent object.
        /// </summary>
        /// <value>The Parent object.</value>
        /// <remarks>
        /// <para>
        /// This member is Collection including this item
        /// in the database.
        /// </para>
        /// </remarks>
        public ApplicationBookingStoreAliass Parent
        {
            get
            {
                OnAccess();
                return (ApplicationBookingStoreAliass)this.m_Parent;
            }
        }

        /// <summary>
        /// Gets class history.
        /// </summary>
        /// <remarks>
        /// <para>
        /// ApplicationBookingStoreAliasHistories is collection of recently refreshed revisions from database table ApplicationBookingStoreAliass.
        /// </para>
        /// </remarks>
        public ApplicationBookingStoreAliasHistories History
        {
            get 
            {
                // A new history collection is created on each read.
                return this.Root().Factory.CreateApplicationBookingStoreAliasHistories (this.Root(), this);
            }
        }

        /// <summary>
        /// Gets ID.
        /// </summary>
        /// <value>The ID.</value>
        /// <remarks>
        /// <para>
        /// This member is
        /// database identifier of table ApplicationBookingStore.
        /// </para>
        /// </remarks>
        public System.Guid ApplicationBookingStoreID
        {
            get { return m_IDApplicationBookingStore; }
            // The internal setter skips CanChange and SetChanged, so the change is not flagged.
            internal set { m_IDApplicationBookingStore = value; }
        }

        /// <summary>
        /// Gets or Sets ApplicationBookingStore.
        /// </summary>
        /// <value>The related ApplicationBookingStore class object.</value>
        /// <remarks>
        /// <para>
        /// This member is Object of class ApplicationBookingStore represented by database column IDApplicationBookingStore.
        /// </para>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public ApplicationBookingStore ApplicationBookingStore
        {
            get
            {
                // An empty store ID throws EmptyMemberPropertyException instead of returning null.
                if (m_IDApplicationBookingStore != Guid.Empty)
                {
                    // The root cache is checked before querying a collection filtered by the
                    // upper-case ID.
                    ITreeBase treeBase = this.Root().Cache.GetObject(m_IDApplicationBookingStore);
                    if (treeBase is ApplicationBookingStore)
                        return (ApplicationBookingStore)treeBase;

                    ApplicationBookingStores coll = this.Root().Factory.CreateApplicationBookingStores(null,IsReadOnly);
                    coll.Init (WC_PREFIX + "ID='" + m_IDApplicationBookingStore.ToString().ToUpper() + "'");
                    // When no row matches, the result is null or an exception, per the root's
                    // IndexerThrowsException.
                    return coll[m_IDApplicationBookingStore];
                }
                else throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ApplicationBookingStore");
            }
            set
            {
                // Loading first, when allowed, stops a later load from overwriting the assigned
                // ID.
                if (this.Root().AllowSetterToRefreshMember)
                    OnAccess();

                // If CanChange refuses, the assignment is silently dropped.
                if (CanChange (true))
                {
                    if (value != null)
                    {
                        // Objects from another Root are rejected; only the ID of a same-root
                        // object is stored.
                        if (this.Root() == value.Root())
                        {
                            
                            m_IDApplicationBookingStore = value.Identification();
                        }
                        else
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                    }
                    else
                        throw new DWCoreEmptyArgumentException("ApplicationBookingStore");
                    // Reached only after a successful assignment; null and foreign-root values
                    // throw first.
                    SetChanged();
                    
                }
            }
        }

        /// <summary>
        /// Gets ID.
        /// </summary>
        /// <value>The ID.</value>
        /// <remarks>
        /// <para>
        /// This member is
        /// database identifier of table ProjectAlias.
        /// </para>
        /// </remarks>
        public System.Guid ProjectAliasID
        {
            get { return m_IDProjectAlias; }
            // Internal writes here skip change tracking.
            internal set { m_IDProjectAlias = value; }
        }

        /// <summary>
        /// Gets or Sets ProjectAlias.
        /// </summary>
        /// <value>The related ProjectAlias class object.</value>
        /// <remarks>
        /// <para>
        /// This member is Object of class ProjectAlias represented by database column IDProjectAlias.
        /// </para>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public ProjectAlias ProjectAlias
        {
            get
            {
                // An empty alias ID throws; the cache is tried before a database query.
                if (m_IDProjectAlias != Guid.Empty)
                {
                    ITreeBase treeBase = this.Root().Cache.GetObject(m_IDProjectAlias);
                    if (treeBase is ProjectAlias)
                        return (ProjectAlias)treeBase;

                    ProjectAliass coll = this.Root().Factory.CreateProjectAliass(null,IsReadOnly);
                    coll.Init (WC_PREFIX + "ID='" + m_IDProjectAlias.ToString().ToUpper() + "'");
                    return coll[m_IDProjectAlias];
                }
                else throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ProjectAlias");
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                    OnAccess();

                if (CanChange (true))
                {
                    if (value != null)
                    {
                        // The alias must share this Root; a null value throws
                        // DWCoreEmptyArgumentException.
                        if (this.Root() == value.Root())
                        {
                            
                            m_IDProjectAlias = value.Identification();
                        }
                        else
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                    }
                    else
                        throw new DWCoreEmptyArgumentException("ProjectAlias");
                    SetChanged();
                    
                }
            }
        }
        #endregion
    }
}
