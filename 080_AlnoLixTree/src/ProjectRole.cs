namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.Collections;
	using System.Collections.Specialized;

	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Connection;
	using AlnoLix.ServerAPI.Settings;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.Settings;
	using AlnoLix.Tools;
	using AlnoLix.Tools.Xml;
	using AlnoLix.ServerAPI.Security;
	using AlnoLix.ServerAPI.Security.Authorization;
	 
	using Database = AlnoLix.ServerAPI.Database;
    
    public class ProjectRole : DataObjectBase
    {
		
		/// <summary>
        /// Keyword with the same name as MemberProperty
        /// </summary>
        public static string Property_ID
        {
			get
			{
				return MEMBER_ID;
			}
        }
		
		/// <summary>
        /// Keyword with the same name as MemberProperty
        /// </summary>
        public static string Property_IDProjectOrModel
        {
			get
			{
				return MEMBER_IDPROJECTORMODEL;
			}
        }
		
		/// <summary>
        /// Keyword with the same name as MemberProperty
        /// </summary>
        public static string Property_Name
        {
			get
			{
				return MEMBER_NAME;
			}
        }
		
		/// <summary>
        /// Keyword with the same name as MemberProperty
        /// </summary>
        public static string Property_Description
        {
			get
			{
				return MEMBER_DESCRIPTION;
			}
        }
		
		/// <summary>
        /// Keyword with the same name as MemberProperty
        /// </summary>
        public static string Property_ChildOrder
        {
			get
			{
				return MEMBER_CHILDORDER;
			}
        }

        internal override System.Collections.Specialized.StringCollection DataMembers()
        {
            // Order matches the MEMBER_ constants; UpdateMember looks columns up by name, not by
            // this order.
            return new StringCollection() {MEMBER_ID, MEMBER_IDPROJECTORMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_CHILDORDER};
        }

        internal const string CLASSNAME = "ProjectRole";	// name of class
		/// <summary>
		/// The object type differs from CLASSNAME, and it is this value that history lookups send
		/// to SelectHistoryIDs.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelRole";
		internal const bool OBJECTGROUP_SSO = false;
		
//----------------------------------MemberProperty----------------------------------//
        internal const string MEMBER_ID							= "ID";
		internal const string MEMBER_IDPROJECTORMODEL			= "IDProjectOrModel";
		internal const string MEMBER_NAME						= "Name";
		internal const string MEMBER_DESCRIPTION				= "Description";
		internal const string MEMBER_CHILDORDER					= "ChildOrder";
		
        private Guid m_ID = Guid.Empty;
		private Guid m_IDProjectOrModel = Guid.Empty;
		private string m_Name = string.Empty;
		private string m_Description = null;
		private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);

        private ProjectRoleSettings m_ProjectRoleSettings = null;
        private ProjectRoleAuthorizationObjects m_RoleAuthorizationObjects = null;
		private ProjectRolePermissions m_RolePermissions = null;

        protected internal ProjectRole(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        public override System.Guid Identification()
        {
			return m_ID;
		}
		
		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}
		
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}
		
		internal override bool MultipleParentType()
		{
			return true;
		}
		/// <summary>
		/// The name of this object may be not unique.
		/// </summary>
		/// <returns>The name of this object</returns>
		public override string IdentificationName() 
		{
			OnAccess();
			return m_Name;
		}
		
        /// <summary>
		/// Provides the object type (instance method)
		/// </summary>
        public override string ObjectType()
		{
			return ProjectRole.OBJECT_TYPE;
		}

        /// <summary>
        /// Provides the object type (static method)
        /// </summary>
        public static string ObjectName()
        {
            return ProjectRole.OBJECT_TYPE;
        }


		/// <summary>
		/// change the collections
		/// </summary>
		protected override void RefreshCollections() 
		{
			// A role without an ID has no stored children, so its collections are not refreshed.
			if(ID == System.Guid.Empty)
			{
				return ;
			}
            if (m_ProjectRoleSettings != null)
            {
                // Only collections that were already created are refreshed; ones never touched
                // stay unloaded until first use.
                m_ProjectRoleSettings.ForceRefresh();
            }
            if (m_RoleAuthorizationObjects != null)
            {
                m_RoleAuthorizationObjects.ForceRefresh();
            }
			if (m_RolePermissions != null)
			{
				m_RolePermissions.ForceRefresh();
			}
        }
		
		/// <summary>
		/// un-/makes the name unique
		/// </summary>
		/// <returns></returns>
		protected override bool MakeNameUnique() 
		{
			return false;
		}
		
		/// <summary>
		/// clears the object and sets all properties to their default value
		/// </summary>
		protected internal override void Clear() 
		{	
			base.Clear();
			m_IDProjectOrModel = System.Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_ChildOrder.SetNull(); 
   			// Dropping the child collections makes the getters below build and load them again on
   			// next access.
   			m_ProjectRoleSettings = null;
    		m_RoleAuthorizationObjects = null;
			m_RolePermissions = null;
		}

        /// <summary>
        /// returns this member support lazy loading
        /// </summary>
        /// <returns>true - if lazy loading is supported</returns>
        internal override bool SupportLazyLoading()
        {
            return false;
        }

        /// <summary>
        /// Sets all the data members from a DataRow
        /// </summary>
        /// <param name="dr">DataRow containing the members</param>
        internal override void RefreshMember(System.Data.DataRow dr)
		{
			// ToString works both for Guid columns and for string columns holding a Guid.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());;
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());;
			m_Name = (string)dr[MEMBER_NAME];
			if(!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			// A null ChildOrder column is kept as a null DoubleValue, not zero, so it round-trips
			// back to DBNull in UpdateMember.
			if(!(dr[MEMBER_CHILDORDER] is System.DBNull))
			{
				m_ChildOrder.Value = System.Convert.ToDouble(dr[MEMBER_CHILDORDER]);
			}
			else
			{
				m_ChildOrder.SetNull();
			}
   		}
   		
		/// <summary>
		/// updates the array
		/// </summary>
		/// <param name="dt">DataTable to get columnnames from</param>
        /// <param name="arr">array with the values for update</param>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			// A null Description is stored as a null array value.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			if(m_ChildOrder.Null)
			{
				arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = m_ChildOrder.Value;
			}
		}

        protected override void UpdateMemberFinished()
		{
		}

        /// <summary>
        /// sets all lazy properties according to the dr
        /// </summary>
        /// <param name="dr">datarow for setting the lazy member</param>
		/// <param name="refresh">refreshed the lazy properties</param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid)
			{
                
			}
		}
		
		/// <summary>
		/// unloads the unchanged lazy member properties
		/// </summary>
		/// <param name="recursive">frees also the child objects recursiv with</param>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			if (recursive)
			{
                if (m_ProjectRoleSettings != null)
                {
                    m_ProjectRoleSettings.UnloadLazyProperties(true);
                }
                if (m_RoleAuthorizationObjects != null)
                {
                    m_RoleAuthorizationObjects.UnloadLazyProperties(true);
                }
				if (m_RolePermissions != null)
				{
					m_RolePermissions.UnloadLazyProperties(true);
				}
            }
        }

        /// <summary>
		/// update this object and the child objects
		/// throw an exception if object has been updated by another user
        /// </summary>
        /// <param name="recursive">update child objects too</param>
        /// <param name="throwException">throw exception if error</param>
        /// <returns>true - if update successful</returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
			{
				// The role row is written only when it is new or checked out; the child
				// collections are still visited either way.
				if (IsCheckedout || IsNew)
				{
					// Stops at the first failure, so later collections are not written once one
					// step returns false.
					if (!Update(throwException))
					{
						return false;
					}
				}
				
                // Authorization objects and permissions are written even when recursive is false;
                // settings only when recursive is true.
                if (m_RoleAuthorizationObjects != null)
                {
                    if (!m_RoleAuthorizationObjects.UpdateChilds(recursive, throwException))
                    {
                        return false;
                    }
                }
                if (recursive)
				{
                    if (m_ProjectRoleSettings != null)
                    {
                        if (!m_ProjectRoleSettings.UpdateChilds(recursive, throwException))
                        {
                            return false;
                        }
                    }
                }
				if(m_RolePermissions != null)
				{
					if(!m_RolePermissions.UpdateChilds(recursive, throwException))
					{
						return false;
					}
				}
			}
			return true;

		}
		/// <summary>
        /// Autogenerated ID of this class
		/// </summary>
        public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

        /// <summary>
		/// The collection object (ProjectRoles) holding this object
		/// </summary>
		public ProjectRoles Parent
		{
			get
			{
                OnAccess();
				return (ProjectRoles)m_Parent;
			}
		}

		/// <summary>
		/// The collection object with all historic objects holding this object
		/// </summary>
		public ProjectRoleHistories History
		{
			get
			{
				ProjectRoleHistories histories;
				// Every access builds and loads a new history collection from the database, so
				// callers should keep the result rather than read History repeatedly.
				histories = this.Root().Factory.CreateProjectRoleHistories(this.Root(), this);
				return histories;
			
			}
		}
		
		/// <summary>
        /// Project Id. id is generated at the creation of this object.
		/// </summary>
        public Guid ProjectID
		{
			get
			{
				return m_IDProjectOrModel;
			}
			internal set
			{
				m_IDProjectOrModel = value;
			}
		}

		/// <summary>
        /// Project object.(Project). object is generated at the creation of this object.
		/// </summary>
		public Project Project
		{
			get
			{
				if(m_IDProjectOrModel != System.Guid.Empty)
				{
				
					// The cache is tried first; on a miss, a one-row Projects collection filtered
					// by this ID is loaded.
					ITreeBase tmpObj = this.Root().Cache.GetObject(m_IDProjectOrModel);
					if (tmpObj is Project)
					{
						return (Project)tmpObj;
					}
					Projects col = this.Root().Factory.CreateProjects(null, IsReadOnly);
					col.Init(WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
					return col[m_IDProjectOrModel];
				}
				else
				{
					// An unset project ID raises an exception instead of returning null.
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Project");
				}
			}
			set
			{
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
				if (CanChange(true))
				{
					
					if (value != null)
					{
						// Only a project from the same Root is accepted, because the ID must refer
						// to the same server tree.
						if(this.Root() == value.Root())
						{
							m_IDProjectOrModel = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Project");
					}
					
					SetChanged();
				}
			}
		}

        /// <summary>
        /// Name of this class.
        /// </summary>
        public string Name
        {
            get
            {
                OnAccess();
                return m_Name;
            }
            set
            {
                // The refresh before a change depends on the Root setting; without it, a stale
                // copy can be changed and saved.
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Name = value;

                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Description for this class.
        /// </summary>
        public string Description
        {
            get
            {
                OnAccess();
                return m_Description;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Description = value;

                    SetChanged();
                }
            }
        }

        /// <summary>
        /// For the order to be set up.
        /// </summary>
        public DoubleValue ChildOrder
        {
            get
            {
                OnAccess();
                return m_ChildOrder;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    // This stores the passed DoubleValue object itself, so later changes made
                    // through the caller's reference also reach this role.
                    m_ChildOrder = value;

                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Collection of settings for this role
        /// </summary>
        public ProjectRoleSettings ProjectRoleSettings
        {
            get
            {
                // Collections are created only once the role has an ID; for Guid.Empty this
                // returns null.
                if (m_ProjectRoleSettings == null && Identification() != System.Guid.Empty)
                {
                    m_ProjectRoleSettings = this.Root().Factory.CreateProjectRoleSettings(this, IsReadOnly);
                    // The filter uses the upper-case ID text; !IsNew stops a database read for a
                    // role that is not yet stored.
                    m_ProjectRoleSettings.Init(WC_PREFIX + "IDRole='" + Identification().ToString().ToUpper() + "'", !IsNew);
                }
                return m_ProjectRoleSettings;
            }
        }

        /// <summary>
        /// collection of authoriziation objects, on which the role is granted.
        /// </summary>
        public ProjectRoleAuthorizationObjects ProjectRoleAuthorizationObjects
        {
            get 
            {
                if (m_RoleAuthorizationObjects == null && Identification() != System.Guid.Empty)
                {
                    m_RoleAuthorizationObjects = this.Root().Factory.CreateProjectRoleAuthorizationObjects(this, IsReadOnly);
                    m_RoleAuthorizationObjects.Init(WC_PREFIX + "IDRole='" + Identification().ToString().ToUpper() + "'", !IsNew);
                }
                return m_RoleAuthorizationObjects;
            }
        }

        /// <summary>
        /// collection of permissions that belong to this role
        /// </summary>
        public ProjectRolePermissions ProjectRolePermissions
        {
            get
            {
                if (m_RolePermissions == null && Identification() != System.Guid.Empty)
                {
                    m_RolePermissions = this.Root().Factory.CreateProjectRolePermissions(this, IsReadOnly);
                    m_RolePermissions.Init(WC_PREFIX + "IDRole='" + Identification().ToString().ToUpper() + "'", !IsNew);
                }
                return m_RolePermissions;
            }
        }
    }

    /// <summary>
	/// history objects collection.
	/// </summary>
    public class ProjectListHistories : DictionaryBase
	{
        private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

        internal ProjectListHistories()
        {
            m_diction = this;
        }
		
		/// <summary>
		/// chekcs if key existes in collection
		/// </summary>
		/// <param name="key">key</param>
		/// <returns>true - if key exisits</returns>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		public new void Clear()
		{
		}

        /// <summary>
		/// Initialize the history objects collection.
		/// </summary>
		/// <param name="root">  tree root</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			// See ProjectRoleHistories.Init: histories load only into an empty collection.
			InitializeCollection();
		}
		
		/// <summary>
		/// Initialize the read-only collection.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if(this.Count == 0)
			{
				GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}
		
		/// <summary>
		/// Gets the history members of the parent object
		/// </summary>
		private void GetMembers()
		{
			try
			{
				//Get all values that will satisfy the search
				DataTable dtbl=m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				
				
				ProjectListHistory obj;
                foreach (DataRow dr in dtbl.Rows)
				{
					obj = CreateMember(dr);
					if (obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}
		
		/// <summary>
		/// add history object to collection
		/// </summary>
        /// <param name="Obj">ProjectListHistory object</param>
        internal void AddMemberToCollection(ProjectListHistory Obj)
		{
			// Keyed by StampVersion; a duplicate version throws and ends the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		/// <summary>
		/// the item at the position
		/// </summary>
		/// <param name="index">position in collection</param>
		/// <returns>ProjectListHistory object at index</returns>
        public ProjectListHistory this[int index]
		{
			get
			{
				//Check if Index is in range
				int i = -1;
				ProjectListHistory member = null;
				ProjectListHistoriesEnumerator en = GetEnumerator();
				while(en.MoveNext())
				{
					i++;
					member = en.Current;
					if(i == index)
					{
						return member;
					}
				}
				return null;
			}
		}

        /// <summary>
        /// Returns the ProjectListHistoriesEnumerator.
        /// </summary>
        /// <returns>ProjectListHistoriesEnumerator</returns>
        private ProjectListHistoriesEnumerator GetEnumerator()
        {
            return new ProjectListHistoriesEnumerator(base.GetEnumerator());
        }

		/// <summary>
		/// get history object from collection by time
		/// </summary>
		public ProjectListHistory this[System.DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		/// <summary>
		/// history object at time
		/// </summary>
		/// <param name="TimeStamp">time</param>
		/// <returns>ProjectListHistory object at the time</returns>
        private ProjectListHistory TimeStamp(DateTime TimeStamp)
		{
            ProjectListHistory member = null;
            ProjectListHistoriesEnumerator en = GetEnumerator();
			while(en.MoveNext())
			{
                member = en.Current;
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
		/// gets an history object by the version number form the list
		/// </summary>
		/// <param name="Version">Version Number</param>
		/// <returns>ProjectListHistory history object</returns>
        public ProjectListHistory GetHistoryByVersion(int Version)
		{
            ProjectListHistory member = null;
            ProjectListHistoriesEnumerator en = GetEnumerator();
			while(en.MoveNext())
			{
				member = en.Current;
				if(member.StampVersion == Version)
				{
					return member;
				}
			}
			return null;
		}

		/// <summary>
		/// Factory method - creates a new ProjectListHistory history object.
		/// </summary>
		/// <param name="dr">datarow containing the member</param>
        /// <returns>ProjectListHistory</returns>
        protected internal ProjectListHistory CreateMember(DataRow dr)
		{
			ProjectListHistory obj = m_Root.Factory.CreateProjectListHistory(m_Root, m_Parent);
			
			//Init data members
			if (obj != null)
			{	
				obj.RefreshStamp(dr);
			}
			return obj;
		}


        /// <summary>
        /// history object enumerator.
        /// </summary>
        public class ProjectListHistoriesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            /// <summary>
            /// ProjectListHistoriesEnumerator constructor.
            /// </summary>
            /// <param name="baseEnum"></param>
            public ProjectListHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary>
            /// Advances to the next element of the collection.
            /// </summary>
            /// <returns></returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Gets the current element in the collection.
            /// </summary>
            public ProjectListHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (ProjectListHistory)((System.Collections.DictionaryEntry)current).Value;
                }
            }

            /// <summary>
            /// Sets the enumerator to its initial position, which is before
            /// the first element in the collection.
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
