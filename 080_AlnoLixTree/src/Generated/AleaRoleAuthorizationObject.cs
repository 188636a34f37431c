// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>AleaRoleAuthorizationObject</c> represents a AleaRoleAuthorizationObject.
	/// </summary>
	public partial class AleaRoleAuthorizationObject : DataObjectBase
	{
		/// <summary>
		/// ObjectName reports CLASSNAME and ObjectType reports OBJECT_TYPE; the strings differ, so
		/// type checks must use OBJECT_TYPE.
		/// </summary>
		internal const string CLASSNAME = "AleaRoleAuthorizationObject";
		internal const string OBJECT_TYPE = "ModelRoleAuthorizationObject";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";

		/// <summary>
		/// Only m_ID identifies this object; m_IDRole and m_IDAuthorizationObject hold the Guids of
		/// linked objects, with Guid.Empty meaning no link.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDAuthorizationObject;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDRole
		{
			get { return MEMBER_IDROLE; }
		}

		public static string Property_IDAuthorizationObject
		{
			get { return MEMBER_IDAUTHORIZATIONOBJECT; }
		}

		/// <summary>
		/// Lists the same three columns that UpdateMember writes and RefreshMember reads.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDROLE, MEMBER_IDAUTHORIZATIONOBJECT};
		}

		protected internal AleaRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// There is no name column, so the Guid's string form serves as the name; OnAccess still
		/// runs before it is read.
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
		/// m_ID is left untouched after base.Clear, so the cleared object keeps its identity while
		/// both links fall back to Guid.Empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDRole = default(Guid);
			m_IDAuthorizationObject = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			this.m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
		}

		/// <summary>
		/// Each value lands at its column's index in dt; a column missing from dt gives IndexOf -1,
		/// and the write then throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
		}

		/// <summary>
		/// Writes only when valid and either checked out or new; an invalid object returns true
		/// with nothing written, and false comes back only from a failed Update.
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

		public System.Guid ID
		{
			get
			{
				// Returns the field directly, without the OnAccess call that the other getters
				// make.
				return m_ID;
			}
		}

		public AleaRoleAuthorizationObjects Parent
		{
			get
			{
				OnAccess();
				// A direct cast: a parent of another collection type throws InvalidCastException,
				// while a null parent is returned as null.
				return (AleaRoleAuthorizationObjects)(m_Parent);
			}
		}

		public AleaRoleAuthorizationObjectHistories History
		{
			get
			{
				// Each read asks the factory for the histories; nothing is cached here.
				return this.Root().Factory.CreateAleaRoleAuthorizationObjectHistories(this.Root(), this);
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
				// OnAccess runs first only when AllowSetterToRefreshMember is set; if
				// CanChange(true) is false the value is discarded silently and SetChanged is
				// skipped.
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

		public AleaRole AleaRole
		{
			get
			{
				// Lookup order: an empty Guid gives null, then a cached AleaRole is returned; a
				// cache miss, or a cached object of another type, loads the role through a
				// parentless AleaRoles collection filtered on the upper-case ID.
				if (m_IDRole != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDRole);
					if (ic is AleaRole)
					{
						return (AleaRole)ic;
					}
					AleaRoles parent = this.Root().Factory.CreateAleaRoles(null, this.IsReadOnly);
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
				if (CanChange(true))
				{
					// Null unlinks by storing Guid.Empty; a role from another Root throws
					// InconsistentMemberPropertyException, otherwise the role's Identification is
					// stored.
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

		public Guid IDAuthorizationObject
		{
			get
			{
				OnAccess();
				return m_IDAuthorizationObject;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDAuthorizationObject = value;
					SetChanged();
				}
			}
		}

		public AuthorizationObject AuthorizationObject
		{
			get
			{
				// Same resolution as AleaRole: null for an empty Guid, the cached
				// AuthorizationObject when present, otherwise a parentless AuthorizationObjects
				// collection filtered on the upper-case ID.
				if (m_IDAuthorizationObject != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDAuthorizationObject);
					if (ic is AuthorizationObject)
					{
						return (AuthorizationObject)ic;
					}
					AuthorizationObjects parent = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDAuthorizationObject.ToString().ToUpper() + @"'");
					return parent[m_IDAuthorizationObject];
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
						this.m_IDAuthorizationObject = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDAuthorizationObject = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
