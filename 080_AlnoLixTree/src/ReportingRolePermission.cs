/*
 * Represents one stored link between a reporting role and a permission, held as three Guids read
 * from and written to the columns ID, IDRole and IDPermission. RefreshMember fills the fields from
 * a DataRow, and UpdateMember writes them back into a row array in the DataTable's column order.
 * The ReportingRole and Permission getters turn the stored IDs into objects, first through the
 * root cache and then through a one-row collection query. Their setters store only the target's
 * ID, after checking that both objects share the same root. A child collection of
 * ReportingRegisterredRolePermissions, filtered by this record's ID, is created on first access
 * and is then refreshed, unloaded and saved together with this object.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Search;

namespace AlnoLix.Tree
{
	public class ReportingRolePermission : DataObjectBase
	{
        	#region Internal
		internal const string CLASSNAME = "ReportingRolePermission";
		/// <summary>
		/// ObjectType and ObjectName both return this value, not CLASSNAME.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// These column names are used both to read rows in RefreshMember and to place values in
		/// UpdateMember, and DataMembers lists the same three.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDPERMISSION = "IDPermission";
		
		internal override StringCollection DataMembers()
		{
			return new StringCollection { 
			MEMBER_ID,
			MEMBER_IDROLE,
			MEMBER_IDPERMISSION};
		}
		/// <summary>
		/// Guid.Empty means unset. RefreshCollections does nothing while the ID is empty, and the
		/// lazy child getter returns null in that case.
		/// </summary>
		private System.Guid m_ID = System.Guid.Empty;
		private System.Guid m_IDRole = System.Guid.Empty;
		private System.Guid m_IDPermission = System.Guid.Empty;

		#region Lazy collections
		/// <summary>
		/// A null value means the child collection has not been loaded yet. Clear resets it to
		/// null, so the next access queries again.
		/// </summary>
		private ReportingRegisterredRolePermissions m_RegisterredRolePermissions = null;
		#endregion

		#region Lazy properties

        #endregion //Lazy properties
        #region Property fieldnames

        public static string Property_ID
        {
            get { return MEMBER_ID; }
        }
        public static string Property_IDRole
        {
            get { return MEMBER_IDROLE; }
        }
        public static string Property_IDPermission
        {
            get { return MEMBER_IDPERMISSION; }
        }
        #endregion //Property fieldnames

		#endregion //Internal

		#region Construction
        protected internal ReportingRolePermission(DataCollectionBase Parent,bool ReadOnly) : base(Parent,ReadOnly) { }
		public override Guid Identification()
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
			return false;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		public override string IdentificationName()
		{
			// This record has no display name, so its identification name is always empty.
			return String.Empty;
		}
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
        public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

        #endregion //Construction

        #region Refresh
    
		protected override void RefreshCollections()
		{
			if(ID == Guid.Empty) return;
			// Only a child collection that has already been created is refreshed. One that was
			// never accessed stays null and loads fresh on first use.
			if(m_RegisterredRolePermissions != null) m_RegisterredRolePermissions.ForceRefresh();
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}
		#endregion //Refresh
		#region Load
		protected internal override void Clear()
		{
			// m_ID is not reset here, so the object keeps its identity while its data fields go
			// back to empty.
			base.Clear ();
			m_IDRole = Guid.Empty;
			m_IDPermission = Guid.Empty;
			m_RegisterredRolePermissions = null;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
			m_IDPermission = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
		}
		#endregion //Load

		#region LazyLoad and update
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// IndexOf puts each value at its column's position, so arr must be laid out like dt. A
			// missing column makes IndexOf return -1, and the array write then throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
		}

		protected override void UpdateMemberFinished()
		{}
		
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid) return;
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// The child collection is unloaded only for a recursive call and only when it has been
			// created.
			if (recursive && m_RegisterredRolePermissions != null) m_RegisterredRolePermissions.UnloadLazyProperties(true);
		}
		
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				// Only a checked-out or new object is written. An invalid object skips all saving
				// and still returns true.
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!this.Update(throwException)) {
						return false;
					}
				}
				// The child collection is saved after this object. The first failure returns false
				// and stops.
				if(m_RegisterredRolePermissions != null)
                    if (!m_RegisterredRolePermissions.UpdateChilds(recursive, throwException)) return false;
			} 
			return true; 
		}
    #endregion //LazyLoad and update

        #region Properties

		public ReportingRolePermissions Parent 
		{
			get
			{
				OnAccess();
				return (ReportingRolePermissions)m_Parent;
			}
		}




		/// <summary>
		/// Gets the object id.
		/// </summary>
		/// <value>The object id.</value>
		public System.Guid ID 
		{
			get
			{
				return m_ID;
			}
		}

		public ReportingRolePermissionHistories History
		{
			get
			{
				// The factory builds a new history collection on every access; nothing is cached
				// here.
				return Root().Factory.CreateReportingRolePermissionHistories(Root(),this);
			}
		}

		public System.Guid ReportingRoleID
		{
			get
			{
				return m_IDRole;
			}
			internal set
			{
				m_IDRole = value;
			}
		}

		public ReportingRole ReportingRole 
		{
			/// <Remarks>This property needs to be executed in OnAccess, which can lead to recursion.</Remarks>
			get
			{
				if (m_IDRole!=Guid.Empty)
				{
					// A cache hit of the wrong type is treated like a miss and falls through to
					// the query.
					ITreeBase iTree = Root().Cache.GetObject(m_IDRole);
					if (iTree is ReportingRole) return (ReportingRole)iTree;
					else
					{
						ReportingRoles objColl = Root().Factory.CreateReportingRoles(null,this.IsReadOnly);
						// On a cache miss, a collection is filtered by ID. For example, ID 1a2b...
						// gives the clause WC_PREFIX + "ID='1A2B...'", upper-cased, and the
						// indexer then picks that member.
						objColl.Init(DataObjectBase.WC_PREFIX+"ID='"+m_IDRole.ToString().ToUpper ()+"'");
						return objColl[m_IDRole];
					} 
				}
				// An empty role ID throws instead of returning null.
				throw new EmptyMemberPropertyException(ObjectType(),Identification(),"ReportingRole");
			}
			/// <Remarks>This property must be allowed to be set in OnCreated(), therefore no OnAccess() is used befored CanChange().</Remarks>
			set
			{
				// OnAccess runs only when the root allows it, so the setter still works while the
				// object is being created.
				if (this.Root().AllowSetterToRefreshMember) OnAccess();
				// When CanChange returns false, the ID stays as it is and SetChanged is not
				// called.
				if (CanChange(true))
				{
					if (value != null) 
					{
						// Only the target's ID is stored. A target from another root throws with
						// both CosIDs, and null throws DWCoreEmptyArgumentException, so SetChanged
						// is reached only after a successful assignment.
						if (this.Root() == value.Root()) m_IDRole = value.Identification();
						else throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
					}
					else throw new DWCoreEmptyArgumentException("ReportingRole");
					SetChanged();
				}
			}
		}

		public System.Guid PermissionID
		{
			get
			{
				return m_IDPermission;
			}
			internal set
			{
				m_IDPermission = value;
			}
		}

		public Permission Permission 
		{
			/// <Remarks>This property needs to be executed in OnAccess, which can lead to recursion.</Remarks>
			get
			{
				// This follows the same steps as ReportingRole: a cache lookup, then a query
				// filtered by the upper-cased ID, and an exception if the ID is empty.
				if (m_IDPermission!=Guid.Empty)
				{
					ITreeBase iTree = Root().Cache.GetObject(m_IDPermission);
					if (iTree is Permission) return (Permission)iTree;
					else
					{
						Permissions objColl = Root().Factory.CreatePermissions(null,this.IsReadOnly);
						objColl.Init(DataObjectBase.WC_PREFIX+"ID='"+m_IDPermission.ToString().ToUpper ()+"'");
						return objColl[m_IDPermission];
					} 
				}
				throw new EmptyMemberPropertyException(ObjectType(),Identification(),"Permission");
			}
			/// <Remarks>This property must be allowed to be set in OnCreated(), therefore no OnAccess() is used befored CanChange().</Remarks>
			set
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					if (value != null) 
					{
						// Only the permission's ID is kept, and only when it belongs to the same
						// root.
						if (this.Root() == value.Root()) m_IDPermission = value.Identification();
						else throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
					}
					else throw new DWCoreEmptyArgumentException("Permission");
					SetChanged();
				}
			}
		}

		#region Lazy properties
        public ReportingRegisterredRolePermissions ReportingRoleRegisterredRolePermissions 
		{
			get
			{
				// The collection is created once and only after this object has an ID. Until then
				// the getter returns null.
				if(m_RegisterredRolePermissions == null && Identification() != System.Guid.Empty)
				{
					m_RegisterredRolePermissions = Root().Factory.CreateReportingRegisterredRolePermissions(this,this.IsReadOnly);
					// The child rows are filtered by IDRolePerm equal to this record's upper-cased
					// ID. The second argument is false for a new object.
					m_RegisterredRolePermissions.Init(DataObjectBase.WC_PREFIX+"IDRolePerm='"+Identification().ToString().ToUpper()+"'",!IsNew);
				}
				return m_RegisterredRolePermissions;
			}
		}
    	#endregion //Lazy properties

           #endregion Properties
	}
}
