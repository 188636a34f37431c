/*
 * Represents one row that links a project or model role to a permission by holding three Guids:
 * its own ID, the role's ID and the permission's ID. RefreshMember reads these Guids from a
 * DataRow, and UpdateMember writes them back into an object array by column name, so both depend
 * on the MEMBER_ column constants. On every read, ProjectRole and Permission turn the stored Guids
 * into objects through the root's factory. The registered-permission child collection is built
 * once, cached in a field, and dropped again by Clear. Every public property wraps its failures in
 * COMTreeException.
 */
namespace FendeZo
{
	using System.ComponentModel;
	using System.Runtime.InteropServices;

	[Description("Map of project/model role to permission")]
	[Guid("d6f4230b-5aee-4fc6-b446-97741ad02ea8")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	public  class ProjectRolePermission : DataObjectBase
	{
		#region member names.

		/// <summary>
		/// Type name returned by both ObjectType and ObjectName; a history collection sends it,
		/// together with this object's ID, to select history rows.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// Column names that RefreshMember and UpdateMember use to find each Guid in a DataRow or
		/// DataTable.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDPERMISSION = "IDPermission";

		#endregion

		private  System.Guid m_ID;
		private  System.Guid m_IDRole;
		private  System.Guid m_IDPermission;

		/// <summary>
		/// Cached child collection. It stays null until the ProjectRegisterredRolePermissions
		/// getter builds it for a non-empty ID, and Clear sets it back to null.
		/// </summary>
		private ProjectRegisterredRolePermissions m_RegisterredRolePermissions;

		protected internal ProjectRolePermission(
			DataCollectionBase Parent , bool ReadOnly):base(Parent , ReadOnly)
		{
		}

		///<exclude/>
		 [ComVisible(false)]
		public override System.Guid Identification()
		{
			return m_ID;
		}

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
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		///<exclude/>
		 [ComVisible(false)]
		public override string IdentificationName()
		{
			// Returns no name, because the fields of this link object are only Guids.
			return string.Empty;
		}

		///<exclude/>
		 [ComVisible(false)]
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		///<exclude/>
		 [ComVisible(false)]
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
			// Compares the string form of m_ID with that of Guid.Empty, so an object without an ID
			// skips the refresh.
			if (ID == System.Guid.Empty.ToString()) return;

			// Only a child collection that has already been built gets refreshed; one that was
			// never read stays unbuilt.
			if (m_RegisterredRolePermissions != null)
				m_RegisterredRolePermissions.ForceRefresh();
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}


		protected internal override void Clear()
		{
			base.Clear();

			// Clears the role, the permission and the cached child collection, so the next child
			// read builds a fresh collection; m_ID is not reset here.
			m_IDRole = System.Guid.Empty;
			m_IDPermission = System.Guid.Empty;
			m_RegisterredRolePermissions = null;
		}

		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Each cell is read as text through ToString and then converted by
			// DWConvertion.ToGuid.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
			m_IDPermission = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
		}

		protected override void UpdateMember(System.Data.DataTable dt , ref object[] arr)
		{
			// Lazy loading runs before any values are copied into arr, which is indexed by each
			// column's position in dt.
			if (!LazyLoaded())
				LoadLazyProperties(true);

			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = this.m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = this.m_IDPermission;
		}

		protected override void LoadLazy(System.Data.DataRow dr , bool refresh)
		{
			if (IsValid ) { }
		}

		internal override bool UpdateWithChildCollections(bool recursive , bool throwException)
		{
			// An invalid object is skipped and still reported as success.
			if( IsValid )
			{
				// Only a checked-out or new object saves itself; otherwise only its children are
				// saved.
				if( IsCheckedout || IsNew )
				{
					if( !Update(throwException) )
						return false;
				}

				if( m_RegisterredRolePermissions != null )
				{
					// Children are saved only if the collection was built. The first failed save
					// returns false and skips the rest.
					if( !m_RegisterredRolePermissions.UpdateChilds(recursive , throwException))
						return false;
				}
			}
			return true;
		}


		public string ID
		{
			[ DispId(50000),Description("read-only ID of the data object") ]
			get
			{
				// Exposes the Guid as text, and RefreshCollections compares against this string
				// form.
				return  m_ID.ToString();
			}
		}

		public ProjectRolePermissions Parent
		{
			[ DispId(50001),Description("Returns the parent object.") ]
			get
			{
				OnAccess();
				return (ProjectRolePermissions) m_Parent;
			}
		}

		public ProjectRolePermissionHistories History
		{
			[ DispId(50002),Description("return the ProjectRolePermissionHistories collection") ]
			get
			{
				try
				{
					// Builds a new history collection and loads it from the data store on every
					// read, so callers should keep the result rather than read History repeatedly.
					ProjectRolePermissionHistories histories = new ProjectRolePermissionHistories(this.Root);
					histories.Init(this);
					return histories;
				}
				catch (System.Exception exc)
				{
					throw new COMTreeException(exc);
				}
			}
		}

		public ProjectRole ProjectRole
		{
			[ DispId(110),Description("Referenced ID of the application or model role") ]
			get
			{
				try
				{
					// Each read creates a new ProjectRoles collection filtered on the upper-case
					// role Guid and returns the member with that Guid; nothing is cached.
					if (m_IDRole != System.Guid.Empty)
					{
						ProjectRoles oProjectRoles = this.Root.Factory.CreateProjectRoles(null , IsReadOnly);
						oProjectRoles.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
						return oProjectRoles.ItemByGuid(m_IDRole);
					}
					else
					{
						// Thrown inside the try block, so callers receive it wrapped in
						// COMTreeException like any other failure.
						throw new EmptyMemberPropertyException(ObjectType() , Identification() , "ProjectRole");
					}
				}
				catch (System.Exception exc)
				{
					throw new COMTreeException(exc);
				}
			}
			set
			{
				try
				{
					// When CanChange(true) returns false, the setter neither assigns nor throws
					// here.
					if (CanChange(true))
					{
						if (value != null)
						{
							// The role must belong to the same Root; otherwise the exception
							// reports the CosID of both roots.
							if (this.Root == value.Root)
							{
								m_IDRole = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root , ObjectType() , Root.CosID , value.Root.CosID);
							}
						}
						else
						{
							throw new AlnoLix.Tools.DWCoreEmptyArgumentException("ProjectRole");
						}
						// The object is marked changed only after a successful assignment; the
						// null and foreign-root cases throw before this line.
						SetChanged();
					}
				}
				catch (System.Exception exc)
				{
					throw new COMTreeException(exc);
				}
			}
		}

		public Permission Permission
		{
			[ DispId(120),Description("Referenced ID of the permission") ]
			get
			{
				try
				{
					// Follows the ProjectRole pattern: each read builds a fresh Permissions
					// collection filtered on the upper-case Guid, and an empty Guid raises an
					// error that ends up wrapped in COMTreeException.
					if (m_IDPermission != System.Guid.Empty)
					{
						Permissions oPermissions = this.Root.Factory.CreatePermissions(null , IsReadOnly);
						oPermissions.Init(WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
						return oPermissions.ItemByGuid(m_IDPermission);
					}
					else
					{
						throw new EmptyMemberPropertyException(ObjectType() , Identification() , "Permission");
					}
				}
				catch (System.Exception exc)
				{
					throw new COMTreeException(exc);
				}
			}
			set
			{
				try
				{
					// Mirrors the ProjectRole setter: the value must be non-null and share this
					// Root, and only then is SetChanged called.
					if (CanChange(true))
					{
						if (value != null)
						{
							if (this.Root == value.Root)
							{
								m_IDPermission = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root , ObjectType() , Root.CosID , value.Root.CosID);
							}
						}
						else
						{
							throw new AlnoLix.Tools.DWCoreEmptyArgumentException("Permission");
						}
						SetChanged();
					}
				}
				catch (System.Exception exc)
				{
					throw new COMTreeException(exc);
				}
			}
		}

		public ProjectRegisterredRolePermissions ProjectRegisterredRolePermissions
		{
			[ DispId(118300),Description("Returns the main ProjectRegisterredRolePermissions collection.") ]
			get
			{
				ProjectRegisterredRolePermissions retval;

				try
				{
					// Built only on the first read that has a non-empty ID, filtered on IDRolePerm
					// equal to this object's upper-case ID. While the ID is empty, the getter
					// returns null.
					if( m_RegisterredRolePermissions == null && Identification() != System.Guid.Empty )
					{
						m_RegisterredRolePermissions = this.Root.Factory.CreateProjectRegisterredRolePermissions(this , IsReadOnly);
						m_RegisterredRolePermissions.Init( WC_PREFIX + "IDRolePerm='" + this.Identification().ToString().ToUpper() + "'");
					}
					retval = m_RegisterredRolePermissions;
				}
				catch (System.Exception exc)
				{
					throw new COMTreeException(exc);
				}
				return retval;
			}
		}
	}
}
