/*
 * Represents one SSO link between an SsoPermission and an SsoRole, stored as three Guids in the
 * columns ID, IDPerm and IDRole. Unlike non-SSO records, it reports IsSsoMember as true and sets
 * OBJECTGROUP_SSO. RefreshMember reads the Guids from a DataRow, and UpdateMember writes them back
 * into a row array by column position. The SsoPermission and SsoRole getters resolve the stored
 * IDs through the root cache or a one-row query, and the setters keep only the target's ID after a
 * same-root check. It has no child collections, so saving and unloading affect only this object.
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
	public class SsoRolePermission : DataObjectBase
	{
        	#region Internal
		internal const string CLASSNAME = "SsoRolePermission";
		internal const string OBJECT_TYPE = "SsoRolePermission";
		internal const bool OBJECTGROUP_SSO = true;
		/// <summary>
		/// These column names are shared by RefreshMember, UpdateMember and DataMembers. Renaming
		/// one must keep all three in step.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPERM = "IDPerm";
		internal const string MEMBER_IDROLE = "IDRole";
		
		internal override StringCollection DataMembers()
		{
			return new StringCollection { 
			MEMBER_ID,
			MEMBER_IDPERM,
			MEMBER_IDROLE};
		}
		/// <summary>
		/// Guid.Empty means unset. The related-object getters throw EmptyMemberPropertyException on
		/// an empty ID.
		/// </summary>
		private System.Guid m_ID = System.Guid.Empty;
		private System.Guid m_IDPerm = System.Guid.Empty;
		private System.Guid m_IDRole = System.Guid.Empty;

        #region Property fieldnames

        public static string Property_ID
        {
            get { return MEMBER_ID; }
        }
        public static string Property_IDPerm
        {
            get { return MEMBER_IDPERM; }
        }
        public static string Property_IDRole
        {
            get { return MEMBER_IDROLE; }
        }
        #endregion //Property fieldnames

		#endregion //Internal

		#region Construction
        protected internal SsoRolePermission(DataCollectionBase Parent,bool ReadOnly) : base(Parent,ReadOnly) { }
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
			return true;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		public override string IdentificationName()
		{
			// This link has no display name, so its identification name is always empty.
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
			// There are no child collections, so this only returns early for an unsaved object.
			if(ID == Guid.Empty) return;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}
		#endregion //Refresh
		#region Load
		protected internal override void Clear()
		{
			base.Clear ();
			// m_ID is left unchanged, so the object keeps its identity while its two links are
			// cleared.
			m_IDPerm = Guid.Empty;
			m_IDRole = Guid.Empty;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// ToGuid parses each column's string form.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDPerm = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPERM].ToString());
			m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
		}
		#endregion //Load

		#region LazyLoad and update
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value goes to the position of its column in dt, so arr must match dt's column
			// layout. A missing column gives index -1 and the write throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPERM)] = m_IDPerm;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
		}

		protected override void UpdateMemberFinished()
		{}
		
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid) return;
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				// Only a checked-out or new object is written. An invalid object returns true
				// without saving.
				if ((this.IsCheckedout || this.IsNew))
				{
					// A failed Update returns false, and the throwException argument is passed on
					// to it.
					if (!this.Update(throwException)) {
						return false;
					}
				}
			} 
			return true; 
		}
    #endregion //LazyLoad and update

        #region Properties

		public SsoRolePermissions Parent 
		{
			get
			{
				OnAccess();
				return (SsoRolePermissions)m_Parent;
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

		public SsoRolePermissionHistories History
		{
			get
			{
				// A new history collection is built by the factory on every access.
				return Root().Factory.CreateSsoRolePermissionHistories(Root(),this);
			}
		}

		public System.Guid SsoPermissionID
		{
			get
			{
				return m_IDPerm;
			}
			internal set
			{
				m_IDPerm = value;
			}
		}

		public SsoPermission SsoPermission 
		{
			/// <Remarks>This property needs to be executed in OnAccess, which can lead to recursion.</Remarks>
			get
			{
				if (m_IDPerm!=Guid.Empty)
				{
					// A cached object of a different type is treated as a miss.
					ITreeBase iTree = Root().Cache.GetObject(m_IDPerm);
					if (iTree is SsoPermission) return (SsoPermission)iTree;
					else
					{
						SsoPermissions objColl = Root().Factory.CreateSsoPermissions(null,this.IsReadOnly);
						// On a miss, the collection is filtered by the upper-cased permission ID
						// and indexed by that same ID.
						objColl.Init(DataObjectBase.WC_PREFIX+"ID='"+m_IDPerm.ToString().ToUpper ()+"'");
						return objColl[m_IDPerm];
					} 
				}
				throw new EmptyMemberPropertyException(ObjectType(),Identification(),"SsoPermission");
			}
			/// <Remarks>This property must be allowed to be set in OnCreated(), therefore no OnAccess() is used befored CanChange().</Remarks>
			set
			{
				// OnAccess is skipped unless the root allows it, so the property can be set while
				// the object is being created.
				if (this.Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					if (value != null) 
					{
						// Only the permission's ID is kept. A different root throws with both
						// CosIDs, and null throws, so SetChanged runs only after a valid
						// assignment.
						if (this.Root() == value.Root()) m_IDPerm = value.Identification();
						else throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
					}
					else throw new DWCoreEmptyArgumentException("SsoPermission");
					SetChanged();
				}
			}
		}

		public System.Guid SsoRoleID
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

		public SsoRole SsoRole 
		{
			/// <Remarks>This property needs to be executed in OnAccess, which can lead to recursion.</Remarks>
			get
			{
				// This follows the same path as SsoPermission: the cache first, then a query by
				// the upper-cased ID, and an exception if the ID is empty.
				if (m_IDRole!=Guid.Empty)
				{
					ITreeBase iTree = Root().Cache.GetObject(m_IDRole);
					if (iTree is SsoRole) return (SsoRole)iTree;
					else
					{
						SsoRoles objColl = Root().Factory.CreateSsoRoles(null,this.IsReadOnly);
						objColl.Init(DataObjectBase.WC_PREFIX+"ID='"+m_IDRole.ToString().ToUpper ()+"'");
						return objColl[m_IDRole];
					} 
				}
				throw new EmptyMemberPropertyException(ObjectType(),Identification(),"SsoRole");
			}
			/// <Remarks>This property must be allowed to be set in OnCreated(), therefore no OnAccess() is used befored CanChange().</Remarks>
			set
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess();
				// When CanChange returns false, m_IDRole is left unchanged and the object is not
				// marked as changed.
				if (CanChange(true))
				{
					if (value != null) 
					{
						// Only the role's ID is stored, and both objects must share one root.
						if (this.Root() == value.Root()) m_IDRole = value.Identification();
						else throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
					}
					else throw new DWCoreEmptyArgumentException("SsoRole");
					SetChanged();
				}
			}
		}

           #endregion Properties
	}
}
