namespace AlnoLix.Tree
{
	#region Using
	
	using System;
	using System.Data;
	using AlnoLix.Tools;
	using AlnoLix.Tools.Log;
	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Database;
	using System.Collections.Specialized;



	#endregion

    /// <summary>
    /// Represents an object class ApplicationPlanningRoleSetting
    /// </summary>
    public class ApplicationPlanningRoleSetting : DataObjectBase
    {
        #region "Constants"
        /// <summary>
        /// Name of the object class 'ApplicationPlanningRoleSetting'
        /// </summary>
        internal const  string CLASSNAME            = "ApplicationPlanningRoleSetting";

        /// <summary>
        /// OBJECT_TYPE differs from CLASSNAME; ObjectType and ObjectName both return it, so it is
        /// the type name other code matches on.
        /// </summary>
        internal const  string OBJECT_TYPE          = "ProjectOrModelRoleSetting";
        internal const  bool OBJECTGROUP_SSO        = false;
        #endregion


        #region "MEMBERS"
		internal const string MEMBER_ID			= "ID";

		internal const string MEMBER_IDROLE			= "IDRole";

		internal const string MEMBER_IDSETTING			= "IDSetting";

		internal const string MEMBER_VALUE			= "Value";

		#endregion


        #region "CONSTANTS MEMBER_NAME"
        

		/// <summary>
		/// This property member name is used in LINQ queries.
		/// </summary>
		public static string Property_ID	{get {return MEMBER_ID;}}

		/// <summary>
		/// This property member name is used in LINQ queries.
		/// </summary>
		public static string Property_IDRole	{get {return MEMBER_IDROLE;}}

		/// <summary>
		/// This property member name is used in LINQ queries.
		/// </summary>
		public static string Property_IDSetting	{get {return MEMBER_IDSETTING;}}

		/// <summary>
		/// This property member name is used in LINQ queries.
		/// </summary>
		public static string Property_Value	{get {return MEMBER_VALUE;}}

		#endregion



		#region "private Members"
		private System.Guid	m_ID;
		private System.Guid	m_IDRole;
		private System.Guid	m_IDSetting;
        private string	m_Value = null;
		#endregion

        #region "Internal methods (implementing DataObjectBase)"

        internal override StringCollection DataMembers()
        {
            // Every persisted column is listed here; a new column must also be read in
            // RefreshMember and written in UpdateMember.
            return new StringCollection(){MEMBER_ID
				, MEMBER_IDROLE
				, MEMBER_IDSETTING
				, MEMBER_VALUE
			};
        }

        /// <summary>
        /// Initializes class instance.
        /// </summary>
        /// <param name="Parent">Parent collection of this object instance.</param>
        /// <param name="ReadOnly">Reed-only instance.</param>
        protected internal ApplicationPlanningRoleSetting(DataCollectionBase Parent, bool ReadOnly):base(Parent,ReadOnly)
        {

        }

        public override System.Guid Identification()
        {
            return m_ID;
        }

        /// <summary>
        /// Sets the key directly without CanChange or SetChanged, so the change is not marked for
        /// saving by itself.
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
        /// The method returns object type ("ProjectOrModelRoleSetting") for the object instance.
        /// </summary>
        /// <returns>
        /// The method returns "ProjectOrModelRoleSetting".
        /// </returns>
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }

		/// <summary>
		/// Get a name of the object class ("ProjectOrModelRoleSetting").
		/// </summary>
		/// <returns>
		/// Return value is "ProjectOrModelRoleSetting".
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
            // An object with an empty key has not been stored yet, so there is nothing to refresh.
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
        /// Every member except m_ID is reset, so the object keeps its identity after Clear.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();

            m_IDRole = new System.Guid();
            m_IDSetting = new System.Guid();
            m_Value = null;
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
			// Values go through ToString before conversion, so a DBNull key reaches ToGuid as an
			// empty string.
			m_ID = DWConvertion.ToGuid (dr[MEMBER_ID].ToString());
			m_IDRole = DWConvertion.ToGuid (dr[MEMBER_IDROLE].ToString());
			m_IDSetting = DWConvertion.ToGuid (dr[MEMBER_IDSETTING].ToString());
			// Value is the only nullable column here: DBNull becomes null, and UpdateMember writes
			// that null back.
			if (!(dr[MEMBER_VALUE] is DBNull))
				m_Value = (string)dr[MEMBER_VALUE];
			else
				m_Value = null;
			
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
			// IndexOf returns -1 for an unknown column, and writing arr at -1 throws, so every
			// name must exist in dt.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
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
            // With SupportLazyLoading false there are no lazy members; invalid objects are skipped
            // outright.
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
            // Only new or checked-out objects are written; others return true without touching the
            // database. A false from Update is passed straight up.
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
        /// This member is database identifier of table ApplicationPlanningRoleSettings.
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
        public ApplicationPlanningRoleSettings Parent
        {
            get
            {
                OnAccess();
                return (ApplicationPlanningRoleSettings)this.m_Parent;
            }
        }

        /// <summary>
        /// Gets class history.
        /// </summary>
        /// <remarks>
        /// <para>
        /// ApplicationPlanningRoleSettingHistories is collection of recently refreshed revisions from database table ApplicationPlanningRoleSettings.
        /// </para>
        /// </remarks>
        public ApplicationPlanningRoleSettingHistories History
        {
            get 
            {
                // A new history collection is built on every read; keep the returned reference to
                // reuse it.
                return this.Root().Factory.CreateApplicationPlanningRoleSettingHistories (this.Root(), this);
            }
        }

        /// <summary>
        /// Gets or Sets IDRole.
        /// </summary>
        /// <value>The IDRole.</value>
        /// <remarks>
        /// <para>
        /// This member is
        /// database identifier of table ApplicationPlanningRole.
        /// </para>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public System.Guid IDRole
        {
            get
            {
                OnAccess();
                return m_IDRole;
            }
            set
            {
                // Loading before the write, when the root allows it, keeps a later load from
                // overwriting the new value.
                if (this.Root().AllowSetterToRefreshMember)
                    OnAccess();

                // When CanChange refuses, the value is dropped and nothing is marked changed.
                if (CanChange (true))
                {
                    m_IDRole = value;
                    SetChanged();
                    
                }
            }
        }

        /// <summary>
        /// Gets Role.
        /// </summary>
        /// <value>The related Role class object.</value>
        /// <remarks>
        /// <para>
        /// This member is Object of class ApplicationPlanningRole represented by database column IDRole.
        /// </para>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public ApplicationPlanningRole Role
        {
            get
            {
                OnAccess();
                // This getter loads members through OnAccess, and an empty role ID gives null
                // rather than an exception.
                if (m_IDRole != Guid.Empty)
                {
                    // The root cache is tried first; only on a miss is a collection filtered by
                    // the upper-case ID string queried.
                    ITreeBase treeBase = this.Root().Cache.GetObject(m_IDRole);
                    if (treeBase is ApplicationPlanningRole)
                        return (ApplicationPlanningRole)treeBase;

                    ApplicationPlanningRoles coll = this.Root().Factory.CreateApplicationPlanningRoles(null,IsReadOnly);
                    coll.Init (WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
                    // When no row matches, the indexer returns null or throws, depending on the
                    // root's IndexerThrowsException.
                    return coll[m_IDRole];
                }
                return null;
            }
        }

        /// <summary>
        /// Gets ID.
        /// </summary>
        /// <value>The ID.</value>
        /// <remarks>
        /// <para>
        /// This member is
        /// database identifier of table Setting.
        /// </para>
        /// </remarks>
        public System.Guid SettingID
        {
            get { return m_IDSetting; }
            // The internal setter bypasses CanChange and SetChanged, so the object is not flagged
            // as changed.
            internal set { m_IDSetting = value; }
        }

        /// <summary>
        /// Gets or Sets Setting.
        /// </summary>
        /// <value>The related Setting class object.</value>
        /// <remarks>
        /// <para>
        /// This member is Object of class Setting represented by database column IDSetting.
        /// </para>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public Setting Setting
        {
            get
            {
                OnAccess();
                // An empty setting ID throws EmptyMemberPropertyException, unlike Role, which
                // returns null.
                if (m_IDSetting != Guid.Empty)
                {
                    ITreeBase treeBase = this.Root().Cache.GetObject(m_IDSetting);
                    if (treeBase is Setting)
                        return (Setting)treeBase;

                    Settings coll = this.Root().Factory.CreateSettings(null,IsReadOnly);
                    coll.Init (WC_PREFIX + "ID='" + m_IDSetting.ToString().ToUpper() + "'");
                    return coll[m_IDSetting];
                }
                else throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Setting");
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                    OnAccess();

                if (CanChange (true))
                {
                    if (value != null)
                    {
                        // The related object must belong to the same Root; a foreign root or a
                        // null value throws and leaves m_IDSetting unchanged.
                        if (this.Root() == value.Root())
                        {
                            
                            m_IDSetting = value.Identification();
                        }
                        else
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                    }
                    else
                        throw new DWCoreEmptyArgumentException("Setting");
                    // Reached only after a valid assignment, since both failure branches throw.
                    SetChanged();
                    
                }
            }
        }

        /// <summary>
        /// Gets or Sets Value.
        /// </summary>
        /// <value>The Value.</value>
        /// <remarks>
        /// <para>
        /// This member is not important.
        /// </para>
        /// </remarks>
        public string Value
        {
            get
            {
                OnAccess();
                return m_Value;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                    OnAccess();

                if (CanChange(true))
                {
                    m_Value = value;
                    SetChanged();
                    
                }
            }
        }

        #endregion
    }
}
