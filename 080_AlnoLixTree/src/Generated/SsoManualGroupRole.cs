// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoManualGroupRole</c> represents a SsoManualGroupRole.
	/// </summary>
	public partial class SsoManualGroupRole : DataObjectBase
	{
		internal const string CLASSNAME = "SsoManualGroupRole";
		/// <summary>
		/// Unlike CLASSNAME, this constant holds "SsoRoleAuthenticationObj". ObjectType() and
		/// ObjectName() therefore return different text for this class, and code keyed on one must
		/// not be fed the other.
		/// </summary>
		internal const string OBJECT_TYPE = "SsoRoleAuthenticationObj";
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// UpdateMember and DataMembers use these constants, while RefreshMember repeats the column
		/// names as literals.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDSSOMANUALGROUP = "IDSsoManualGroup";

		private Guid m_ID;
		private Guid m_IDCombAuthObj;
		private Guid m_IDRole;
		private Guid m_IDSsoManualGroup;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDCombAuthObj
		{
			get { return MEMBER_IDCOMBAUTHOBJ; }
		}

		public static string Property_IDRole
		{
			get { return MEMBER_IDROLE; }
		}

		public static string Property_IDSsoManualGroup
		{
			get { return MEMBER_IDSSOMANUALGROUP; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDCOMBAUTHOBJ, MEMBER_IDROLE, MEMBER_IDSSOMANUALGROUP};
		}

		protected internal SsoManualGroupRole(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Calls OnAccess and returns the id as text, so the display name is the Guid string.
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
		/// m_ID is kept, so identity survives Clear; the three link ids go back to Guid.Empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDCombAuthObj = default(Guid);
			m_IDRole = default(Guid);
			m_IDSsoManualGroup = default(Guid);
		}

		/// <summary>
		/// There are no DBNull checks here: all four columns go straight through
		/// DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
			this.m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			this.m_IDSsoManualGroup = DWConvertion.ToGuid(dr["IDSsoManualGroup"]);
		}

		/// <summary>
		/// All four columns must exist in dt, because a missing one gives IndexOf -1 and an
		/// IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDSSOMANUALGROUP)] = m_IDSsoManualGroup;
		}

		/// <summary>
		/// Returns true without saving unless the object is valid and either checked out or new; it
		/// returns false only when Update(throwException) fails.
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
		/// No OnAccess call here, unlike the other getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public SsoManualGroupRoles Parent
		{
			get
			{
				OnAccess();
				return (SsoManualGroupRoles)(m_Parent);
			}
		}

		/// <summary>
		/// A history collection is requested from the factory on every read.
		/// </summary>
		public SsoManualGroupRoleHistories History
		{
			get
			{
				return this.Root().Factory.CreateSsoManualGroupRoleHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// IDCombAuthObj has only this raw Guid accessor, while IDRole and IDSsoManualGroup also
		/// have object-returning properties below.
		/// </summary>
		public Guid IDCombAuthObj
		{
			get
			{
				OnAccess();
				return m_IDCombAuthObj;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDCombAuthObj = value;
					SetChanged();
				}
			}
		}

		public Guid IDRole
		{
			get
			{
				OnAccess();
				return m_IDRole;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDRole = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Empty gives null. A cached object of the right type is returned directly. Otherwise an
		/// SsoRoles collection with no parent and this object's read-only flag is filled using the
		/// upper-cased id and then indexed by it.
		/// </summary>
		public SsoRole SsoRole
		{
			get
			{
				if (m_IDRole != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDRole);
					if (ic is SsoRole)
					{
						return (SsoRole)ic;
					}
					SsoRoles parent = this.Root().Factory.CreateSsoRoles(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDRole.ToString().ToUpper() + @"'");
					return parent[m_IDRole];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Null stores Guid.Empty. A role from another Root throws before anything is
				// stored, and the whole block is skipped when CanChange(true) is false.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDRole = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDRole = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDSsoManualGroup
		{
			get
			{
				OnAccess();
				return m_IDSsoManualGroup;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDSsoManualGroup = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolved the same way as SsoRole. The SsoManualGroups Guid indexer returns null for a
		/// miss, or throws MemberDoesNotExistOrIsNotAccessibleException when
		/// Root().IndexerThrowsException is set.
		/// </summary>
		public SsoManualGroup SsoManualGroup
		{
			get
			{
				if (m_IDSsoManualGroup != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDSsoManualGroup);
					if (ic is SsoManualGroup)
					{
						return (SsoManualGroup)ic;
					}
					SsoManualGroups parent = this.Root().Factory.CreateSsoManualGroups(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDSsoManualGroup.ToString().ToUpper() + @"'");
					return parent[m_IDSsoManualGroup];
				}
				return null;
			}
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
						this.m_IDSsoManualGroup = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDSsoManualGroup = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
