// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>RepositoryRolePermission</c> represents a RepositoryRolePermission.
	/// </summary>
	public partial class RepositoryRolePermission : DataObjectBase
	{
		/// <summary>
		/// ObjectName returns CLASSNAME and ObjectType returns OBJECT_TYPE; both hold the same
		/// text. IsSsoMember reports OBJECTGROUP_SSO.
		/// </summary>
		internal const string CLASSNAME = "RepositoryRolePermission";
		internal const string OBJECT_TYPE = "RepositoryRolePermission";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// DataMembers and UpdateMember use these constants as column keys, but RefreshMember reads
		/// the same names as literals. Renaming a column means changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPOSITORYROLE = "IDRepositoryRole";
		internal const string MEMBER_IDPERMISSION = "IDPermission";

		private Guid m_ID;
		private Guid m_IDRepositoryRole;
		private Guid m_IDPermission;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDRepositoryRole
		{
			get { return MEMBER_IDREPOSITORYROLE; }
		}

		public static string Property_IDPermission
		{
			get { return MEMBER_IDPERMISSION; }
		}

		/// <summary>
		/// Builds a new collection on each call, listing the three columns in declaration order.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPOSITORYROLE, MEMBER_IDPERMISSION};
		}

		protected internal RepositoryRolePermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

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

		/// <summary>
		/// There is no name column, so the display name is the ID's Guid text, read after OnAccess.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_ID.ToString();
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// After base.Clear, both foreign keys go back to Guid.Empty. m_ID is left as it is, so the
		/// object keeps its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDRepositoryRole = default(Guid);
			m_IDPermission = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDRepositoryRole = DWConvertion.ToGuid(dr["IDRepositoryRole"]);
			this.m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
		}

		/// <summary>
		/// Writes each field into arr at the position of its column in dt. IndexOf gives -1 for a
		/// missing column and the array write then throws, so dt must carry all three columns.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPOSITORYROLE)] = m_IDRepositoryRole;
			arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
		}

		/// <summary>
		/// Calls Update only when the object is valid and is either checked out or new. Returns
		/// false only when that Update fails, and true in every other case, including when nothing
		/// was written.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Unlike the other getters, ID skips OnAccess and returns the field directly.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// Calls OnAccess, then casts the stored parent to RepositoryRolePermissions.
		/// </summary>
		public RepositoryRolePermissions Parent
		{
			get
			{
				OnAccess();
				return (RepositoryRolePermissions)(m_Parent);
			}
		}

		/// <summary>
		/// Every read calls the factory again with this object as owner, so keep the result if you
		/// need it more than once.
		/// </summary>
		public RepositoryRolePermissionHistories History
		{
			get
			{
				return this.Root().Factory.CreateRepositoryRolePermissionHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// OnAccess runs only when the root's AllowSetterToRefreshMember flag is set. The value is
		/// stored and SetChanged is called only if CanChange(true) allows it; otherwise the field
		/// keeps its old value.
		/// </summary>
		public Guid IDRepositoryRole
		{
			get
			{
				OnAccess();
				return m_IDRepositoryRole;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDRepositoryRole = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolves the role from IDRepositoryRole in this order. Guid.Empty gives null. A
		/// RepositoryRole in the root cache under that key is returned as is. Otherwise a
		/// RepositoryRoles collection with no parent is initialised with an ID filter and indexed
		/// by the key. Example: key 0a1b2c3d-0000-0000-0000-000000000001 gives the filter WC_PREFIX
		/// + "ID='0A1B2C3D-0000-0000-0000-000000000001'".
		/// </summary>
		public RepositoryRole RepositoryRole
		{
			get
			{
				if (m_IDRepositoryRole != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDRepositoryRole);
					if (ic is RepositoryRole)
					{
						return (RepositoryRole)ic;
					}
					RepositoryRoles parent = this.Root().Factory.CreateRepositoryRoles(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDRepositoryRole.ToString().ToUpper() + @"'");
					return parent[m_IDRepositoryRole];
				}
				return null;
			}
			// null clears the key to Guid.Empty. An object from a different Root throws
			// InconsistentMemberPropertyException before the key is touched. Otherwise the key
			// becomes value.Identification().
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDRepositoryRole = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDRepositoryRole = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDPermission
		{
			get
			{
				OnAccess();
				return m_IDPermission;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDPermission = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Uses the same lookup order as RepositoryRole: empty key, then cache, then a Permissions
		/// collection filtered on the upper-cased ID.
		/// </summary>
		public Permission Permission
		{
			get
			{
				if (m_IDPermission != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDPermission);
					if (ic is Permission)
					{
						return (Permission)ic;
					}
					Permissions parent = this.Root().Factory.CreatePermissions(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDPermission.ToString().ToUpper() + @"'");
					return parent[m_IDPermission];
				}
				return null;
			}
			// The cross-root check runs before the assignment, so a rejected permission leaves
			// IDPermission unchanged. Writing IDPermission directly skips this check.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDPermission = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDPermission = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while the ID is Guid.Empty. Otherwise returns a factory-made collection
		/// filtered on IDRepositoryRolePermission equal to this ID in upper case. Init gets !IsNew
		/// as its second argument, so an unsaved object passes false.
		/// </summary>
		public RegisterredRolePermissions RegisterredRolePermissions
		{
			get
			{
				RegisterredRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateRegisterredRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDRepositoryRolePermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
