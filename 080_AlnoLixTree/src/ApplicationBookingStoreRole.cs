namespace AlnoLix.Tree
{
	using System;

	#region ApplicationBookingStoreRole

	/// <summary>
	/// Represents a <see cref="ApplicationBookingStoreRole"/> with its members.
	/// </summary>
	public class ApplicationBookingStoreRole : DataObjectBase
	{ 
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE differ; OBJECT_TYPE is the name used for database and cache
		/// lookups.
		/// </summary>
		internal const string CLASSNAME = "ApplicationBookingStoreRole";
		internal const string OBJECT_TYPE = "ProjectOrModelRole";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_CHILDORDER = "ChildOrder";

		#region streams

		private System.Guid m_ID;
		private System.Guid m_IDProjectOrModel;
		private string m_Description;

		private ApplicationBookingStoreRoleSettings m_ApplicationBookingStoreRoleSettings; 
		private ApplicationBookingStoreRoleAuthorizationObjects m_RoleAuthorizationObjects; 
		private ApplicationBookingStoreRolePermissions m_RolePermissions; 
		#endregion
		#region Properties

		/// <summary>
		/// The Property_ID constant identifies the field ID within the 
		/// Database. It is equal to the public variable MEMBER_ID.
		/// </summary>
		public static string Property_ID
		{ 
			get
			{
				return MEMBER_ID;
			}
		}
		
		/// <summary>
		/// The Property_IDProjectOrModel constant identifies the field IDProjectOrModel within the 
		/// Database. It is equal to the public variable MEMBER_IDPROJECTORMODEL.
		/// </summary>		
		public static string Property_IDProjectOrModel
		{ 
			get
			{
				return MEMBER_IDPROJECTORMODEL;
			}
		}
		
		/// <summary>
		/// The Property_Name constant identifies the field Name within the 
		/// Database. It is equal to the public variable MEMBER_NAME.
		/// </summary>		
		public static string Property_Name
		{ 
			get
			{
				return MEMBER_NAME;
			}
		}
		
		/// <summary>
		/// The Property_Description constant identifies the field Description within the 
		/// Database. It is equal to the public variable MEMBER_DESCRIPTION.
		/// </summary>		
		public static string Property_Description
		{ 
			get
			{
				return MEMBER_DESCRIPTION;
			}
		}
		
		/// <summary>
		/// The Property_ChildOrder constant identifies the field ChildOrder within the 
		/// Database. It is equal to the public variable MEMBER_CHILDORDER.
		/// </summary>		
		public static string Property_ChildOrder
		{ 
			get
			{
				return MEMBER_CHILDORDER;
			}
		}

		#endregion

		#region Methods

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			System.Collections.Specialized.StringCollection ret = new System.Collections.Specialized.StringCollection();
			ret.Add(MEMBER_ID);
			ret.Add(MEMBER_IDPROJECTORMODEL);
			ret.Add(MEMBER_NAME);
			ret.Add(MEMBER_DESCRIPTION);
			ret.Add(MEMBER_CHILDORDER);
			
			return ret;
		}

		#endregion

		#region ClassMembers

		/// <summary>
		/// Represents the database field Name.
		/// </summary>
		private string m_Name = string.Empty;
		
		/// <summary>
		/// Contains the child order within the parent object.
		/// </summary>
		private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false); 


		#endregion

		#region Constructors

		protected internal ApplicationBookingStoreRole(DataCollectionBase Parent, bool ReadOnly):base(Parent, ReadOnly){}
		#endregion

		#region Methods (Protected & Public)
		
		/// <summary>
		/// Gets the Identification of this Instance of type <seealso cref="System.Guid"/>.
		/// </summary>
		/// <returns>The Unique ID of this Treeobject,<code>Guid.Empty</code> if it does not exist.</returns>
		public override System.Guid Identification()
		{
			return this.m_ID;
		}
		
		/// <summary>
		/// Sets the Identification of this Instance <seealso cref="System.Guid"/>.
		/// </summary>
		/// <param name="ID">The <seealso cref="System.Guid"/> of this <see cref="ApplicationBookingStoreRole" /></param>
		internal override void Identification(System.Guid ID)
		{ 
			m_ID = ID;
		}
		
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		
		/// <summary>
		/// Is SSOMember
		/// </summary>
		/// <returns><c>true</c> if issso member if not isso member</returns>
		internal override bool IsSsoMember()
		{
			return false;
		}
		
		/// <summary>
		/// Specifies if this record belongs to a several parents.
		/// Use this property to indicate that this record can exist
		/// as a child of several parents.
		/// </summary>
		/// <returns>true if this <see cref="ApplicationBookingStoreRole"/> has more than one parent at most</returns>
		internal override bool MultipleParentType()
		{
			return true;
		} 
		
		/// <summary>
		/// Gets the identification name (the value of the member configured as designation)
		/// of the TreeObject.
		/// </summary>
		/// <returns>A String with the Designation of the TreeObject.</returns>
		public override string IdentificationName()
		{
			this.OnAccess(); 
			return this.m_Name;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		/// A role without an identity has no child rows to reload, so refresh stops early; only
		/// collections already created are refreshed.
		/// </summary>
		protected override void RefreshCollections()
		{
			if (this.ID == System.Guid.Empty)
				return;
			if (m_ApplicationBookingStoreRoleSettings != null)
				 m_ApplicationBookingStoreRoleSettings.ForceRefresh();
			if (m_RoleAuthorizationObjects != null)
				 m_RoleAuthorizationObjects.ForceRefresh();
			if (m_RolePermissions != null)
				 m_RolePermissions.ForceRefresh();
		}
		
		protected override bool MakeNameUnique()
		{
			return false;
		}



		/// <summary>
		/// Makes the current Instance of the Tree Object <see cref="ApplicationBookingStoreRole"/> to be cleared.
		/// The member is also cleared from the collections that inherited it.
		/// </summary>
		/// <seealso cref="DataCollectionBase"/>.
		/// <seealso cref="Purge"/>
		protected internal override void Clear()
		{			
			// The base clear runs first; child collections are then dropped so the next access
			// rebuilds them from the database.
			base.Clear(); 
			m_IDProjectOrModel = System.Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_ChildOrder.SetNull(); 

			m_ApplicationBookingStoreRoleSettings = null;
			m_RoleAuthorizationObjects = null;
			m_RolePermissions = null; 
		} 
		
		internal override bool SupportLazyLoading() 
		{
			return false;
		}
		
		/// <summary>
		/// Name is cast directly, so a DBNull name throws; Description and ChildOrder map DBNull to
		/// null.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectOrModel = Tools.DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			else
				m_Description = null;
			if (!(dr[MEMBER_CHILDORDER] is System.DBNull))
				m_ChildOrder.Value = System.Convert.ToDouble(dr[MEMBER_CHILDORDER]);
			else
				m_ChildOrder.SetNull();
		}

		/// <summary>
		/// Values are placed by column index, so the table must contain all five member columns.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
			if (m_ChildOrder.Null)
				arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = System.DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = this.m_ChildOrder.Value;
		} 
		
		protected override void UpdateMemberFinished(){ } 

		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid == false)
				return; 
		} 
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			if (recursive)
			{
				if (m_ApplicationBookingStoreRoleSettings != null)
					m_ApplicationBookingStoreRoleSettings.UnloadLazyProperties(true);
				if (m_RoleAuthorizationObjects != null)
					m_RoleAuthorizationObjects.UnloadLazyProperties(true); 
				if (m_RolePermissions != null)
					m_RolePermissions.UnloadLazyProperties(true);
			}
		}  
		
		/// <summary>
		/// The role row is saved before its children, so the child rows always reference a stored
		/// role; a failure stops the chain and returns false.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{ 
			if (IsValid)
			{ 
				if (IsCheckedout || IsNew) 
				{ 
					if (!this.Update(throwException)) 
						return false;
				} 
				if (m_RoleAuthorizationObjects != null) 
				{ 
					if (!m_RoleAuthorizationObjects.UpdateChilds(recursive, throwException))
						return false;
				}

				// Settings are saved only on recursive updates, while authorization objects and
				// permissions are always saved.
				if (recursive)
					if (m_ApplicationBookingStoreRoleSettings != null) 
					{ 
						if (!m_ApplicationBookingStoreRoleSettings.UpdateChilds(recursive, throwException))
							return false; 
					} 

				if (m_RolePermissions != null) 
				{ 
					if (!m_RolePermissions.UpdateChilds(recursive, throwException))
						return false;
				}
				 
			} 
			return true; 
		} 

		#endregion

		#region Property Accessors 

		/// <summary>
		/// Gets the Unique Identifier that represents the underlying database id.
		/// </summary>
		/// <value>Unique Identifier</value>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		} 

		/// <summary>
		/// Gets the <see cref="ApplicationBookingStoreRoles"/> that
		/// is parent of this <see cref="ApplicationBookingStoreRole"/>.
		/// This child instance must only be a member of exactly one <see cref="ApplicationBookingStoreRoles"/>.
		/// </summary>
		/// <value>The <see cref="ApplicationBookingStoreRoles"/> object associated with
		/// this <see cref="ApplicationBookingStoreRole"/>.</value>
		public ApplicationBookingStoreRoles Parent
		{
			get
			{
				this.OnAccess();
				return (ApplicationBookingStoreRoles)m_Parent;
			}
		}

		/// <summary>
		/// Gets an <see cref="ApplicationBookingStoreRoleHistories"/> that refers to the History of this <see cref="ApplicationBookingStoreRole"/>.
		/// </summary>
		/// <value>An history object of this <see cref="ApplicationBookingStoreRole"/></value>		
		public ApplicationBookingStoreRoleHistories History
		{
			// Each read builds a new history object, so callers should keep the result instead of
			// reading the property repeatedly.
			get
			{
				return this.Root().Factory.CreateApplicationBookingStoreRoleHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// Gets or Sets the Unique Identifier that represents the Field IDProjectOrModel.		/// 
		/// </summary>
		/// <value>
		/// Unique Identifier
		/// </value>
		public System.Guid ApplicationBookingStoreID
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
		/// Gets or Sets the ProjectOrModel object for the field (IDProjectOrModel).
		/// </summary>
		/// <value>A ProjectOrModel object representing the Field (IDProjectOrModel)</value>
		public ApplicationBookingStore ApplicationBookingStore
		{
			get
			{
				// An empty store Guid throws EmptyMemberPropertyException rather than returning
				// null.
				if (m_IDProjectOrModel != System.Guid.Empty)
				{ 
					// The cache is tried first; otherwise a one-row query by upper-case Guid loads
					// the store.
					ITreeBase obj = this.Root().Cache.GetObject(m_IDProjectOrModel);
					if (obj is ApplicationBookingStore)
						return (ApplicationBookingStore)obj;
					ApplicationBookingStores coll = this.Root().Factory.CreateApplicationBookingStores(null, this.IsReadOnly);
					coll.Init(WC_PREFIX+MEMBER_ID + "='" 
							+ m_IDProjectOrModel.ToString().ToUpper() + "'");
					return coll[m_IDProjectOrModel];
				}
				else
					throw new EmptyMemberPropertyException(ObjectType(), this.Identification(), "ApplicationBookingStore");
			}
			set
			{

				if (this.Root().AllowSetterToRefreshMember)
					this.OnAccess();
				 
				// When CanChange denies the change, the setter returns without changing anything
				// or flagging the role.
				if (this.CanChange(true))
				{ 
					if (value != null)
					{
						// Both objects must share the same root, so a store from another root
						// cannot be assigned.
						if (this.Root() == value.Root())
							m_IDProjectOrModel = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
						throw new Tools.DWCoreEmptyArgumentException("ApplicationBookingStore");
					SetChanged(); 
				}
			}
		}
		
		/// <summary>
		/// Gets or Sets the string that represents the Field Name.		/// 
		/// </summary>
		/// <value>
		/// 		/// Der Name des Projektes oder Modells.
		/// </value>
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{

				if (this.Root().AllowSetterToRefreshMember)
					this.OnAccess();
				 
				if (this.CanChange(true))
				{
					m_Name = value;
					SetChanged(); 
				}
			}
		}
		
		/// <summary>
		/// Gets or Sets the string that represents the Field Description.		/// 
		/// </summary>
		/// <value>
		/// 		/// Eine Beschreibung des Projektes oder Modells.
		/// </value>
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
					this.OnAccess();
				 
				if (this.CanChange(true))
				{
					m_Description = value;
					SetChanged(); 
				}
			}
		}
		
		/// <summary>
		/// Gets or Sets the double value that represents the Field ChildOrder.		/// 
		/// </summary>
		/// <value>
		/// Value of double
		/// </value>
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
					this.OnAccess();
				 
				if (this.CanChange(true))
				{
					m_ChildOrder = value;
					SetChanged(); 
				}
			}
		}

		#region Relations

		public ApplicationBookingStoreRoleSettings ApplicationBookingStoreRoleSettings
		{
			get
			{				
				if (this.m_ApplicationBookingStoreRoleSettings == null)
				{
					// A role without an identity gets no child collection, and the getter returns
					// null.
					if (this.Identification() != System.Guid.Empty)
					{
						this.m_ApplicationBookingStoreRoleSettings = this.Root().Factory.CreateApplicationBookingStoreRoleSettings(this, this.IsReadOnly);
						// The filter uses the role Guid in upper case; existing roles load rows,
						// while new roles start empty because their rows are not stored yet.
						this.m_ApplicationBookingStoreRoleSettings.Init(DataObjectBase.WC_PREFIX+ApplicationBookingStoreRoleSetting.MEMBER_IDROLE+"='" + this.Identification().ToString().ToUpper()+"'", !this.IsNew);
					}
				}
				return this.m_ApplicationBookingStoreRoleSettings;
			}
		}

		public ApplicationBookingStoreRoleAuthorizationObjects ApplicationBookingStoreRoleAuthorizationObjects
		{
			get
			{				
				if (this.m_RoleAuthorizationObjects == null)
				{
					if (this.Identification() != System.Guid.Empty)
					{
						this.m_RoleAuthorizationObjects = this.Root().Factory.CreateApplicationBookingStoreRoleAuthorizationObjects(this, this.IsReadOnly);
						this.m_RoleAuthorizationObjects.Init(DataObjectBase.WC_PREFIX+ApplicationBookingStoreRoleAuthorizationObject.MEMBER_IDROLE+"='" + this.Identification().ToString().ToUpper()+"'", !this.IsNew);
					}
				}
				return this.m_RoleAuthorizationObjects;
			}
		}

		public ApplicationBookingStoreRolePermissions ApplicationBookingStoreRolePermissions
		{
			get
			{				
				if (this.m_RolePermissions == null)
				{
					if (this.Identification() != System.Guid.Empty)
					{
						this.m_RolePermissions = this.Root().Factory.CreateApplicationBookingStoreRolePermissions(this, this.IsReadOnly);
						this.m_RolePermissions.Init(DataObjectBase.WC_PREFIX+ApplicationBookingStoreRolePermission.MEMBER_IDROLE+"='" + this.Identification().ToString().ToUpper()+"'", !this.IsNew);
					}
				}
				return this.m_RolePermissions;
			}
		}

		#endregion

		#endregion
	}
	#endregion
}
