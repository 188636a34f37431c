// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoManualUserManualGroup</c> represents a SsoManualUserManualGroup.
	/// </summary>
	public partial class SsoManualUserManualGroup : DataObjectBase
	{
		internal const string CLASSNAME = "SsoManualUserManualGroup";
		internal const string OBJECT_TYPE = "SsoManualUserManualGroup";
		/// <summary>
		/// IsSsoMember returns this constant, so every link object reports Sso membership, while
		/// the SsoManualUsers collection reports false for itself.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// These names double as DataTable column names: DataMembers lists them,
		/// IdentificationColumn returns MEMBER_ID and UpdateMember finds columns by them, while
		/// RefreshMember spells the same names as literals, so a rename must change both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMANUALUSER = "IDManualUser";
		internal const string MEMBER_IDMANUALGROUP = "IDManualGroup";

		private Guid m_ID;
		private Guid m_IDManualUser;
		private Guid m_IDManualGroup;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDManualUser
		{
			get { return MEMBER_IDMANUALUSER; }
		}

		public static string Property_IDManualGroup
		{
			get { return MEMBER_IDMANUALGROUP; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMANUALUSER, MEMBER_IDMANUALGROUP};
		}

		protected internal SsoManualUserManualGroup(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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

		public override string IdentificationName()
		{
			OnAccess();
			// With no name column, the identification name is the ID in Guid's default format,
			// lower-case hex digits with hyphens.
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

		protected internal override void Clear()
		{
			// Only the two link fields are reset and m_ID is left alone, so Identification() still
			// returns the same key after clearing.
			base.Clear();
			m_IDManualUser = default(Guid);
			m_IDManualGroup = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDManualUser = DWConvertion.ToGuid(dr["IDManualUser"]);
			this.m_IDManualGroup = DWConvertion.ToGuid(dr["IDManualGroup"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value goes into the slot of its own column; if the table lacks one, IndexOf
			// gives -1 and the array write throws IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMANUALUSER)] = m_IDManualUser;
			arr[dt.Columns.IndexOf(MEMBER_IDMANUALGROUP)] = m_IDManualGroup;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid object that is checked out or new is written, and everything else
			// returns true unsaved, so false means Update itself failed; throwException is passed
			// straight to Update.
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
			// Unlike the other getters this one skips OnAccess and reads the key directly.
			get
			{
				return m_ID;
			}
		}

		public SsoManualUserManualGroups Parent
		{
			get
			{
				OnAccess();
				return (SsoManualUserManualGroups)(m_Parent);
			}
		}

		public SsoManualUserManualGroupHistories History
		{
			get
			{
				// The Root's factory is asked for the history on every read, with this object as
				// its owner.
				return this.Root().Factory.CreateSsoManualUserManualGroupHistories(this.Root(), this);
			}
		}

		public Guid IDManualUser
		{
			get
			{
				OnAccess();
				return m_IDManualUser;
			}
			set
			{
				// OnAccess runs before the write only when the Root allows setters to refresh the
				// member; the value is stored and the object marked changed only if
				// CanChange(true) agrees, otherwise this code drops it without error.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDManualUser = value;
					SetChanged();
				}
			}
		}

		public SsoManualUser SsoManualUser
		{
			get
			{
				// Guid.Empty means no link and gives null; otherwise the Root cache is tried
				// first, and a database load filtered to this single ID happens only when the
				// cache holds nothing of this type.
				if (m_IDManualUser != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDManualUser);
					if (ic is SsoManualUser)
					{
						return (SsoManualUser)ic;
					}
					// The loaded collection has no parent and takes this object's read-only flag;
					// if the row is missing, its indexer returns null or throws depending on
					// Root().IndexerThrowsException.
					SsoManualUsers parent = this.Root().Factory.CreateSsoManualUsers(null, this.IsReadOnly);
					// Guid.ToString() gives lower-case digits, so ToUpper builds a clause ending
					// in ID='0F8FAD5B-D9CB-469F-A165-70867728950E' for that key.
					parent.Init(WC_PREFIX + @"ID='" + m_IDManualUser.ToString().ToUpper() + @"'");
					return parent[m_IDManualUser];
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
					// Assigning null stores Guid.Empty, which the getter maps back to null.
					if (value == null)
					{
						this.m_IDManualUser = System.Guid.Empty;
					}
					else
					{
						// An object from another Root is rejected before the field changes, so the
						// old link stays and SetChanged is not called.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDManualUser = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDManualGroup
		{
			get
			{
				OnAccess();
				return m_IDManualGroup;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDManualGroup = value;
					SetChanged();
				}
			}
		}

		public SsoManualGroup SsoManualGroup
		{
			get
			{
				if (m_IDManualGroup != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDManualGroup);
					if (ic is SsoManualGroup)
					{
						return (SsoManualGroup)ic;
					}
					SsoManualGroups parent = this.Root().Factory.CreateSsoManualGroups(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDManualGroup.ToString().ToUpper() + @"'");
					return parent[m_IDManualGroup];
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
						this.m_IDManualGroup = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDManualGroup = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
