// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>AleaRoleSetting</c> represents a AleaRoleSetting.
	/// </summary>
	public partial class AleaRoleSetting : DataObjectBase
	{
		/// <summary>
		/// Here CLASSNAME and OBJECT_TYPE hold the same string, so ObjectName and ObjectType report
		/// the same value.
		/// </summary>
		internal const string CLASSNAME = "AleaRoleSetting";
		internal const string OBJECT_TYPE = "AleaRoleSetting";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";

		private Guid m_ID;
		private Guid m_IDRole;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDRole
		{
			get { return MEMBER_IDROLE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Lists the two stored columns, the same pair that UpdateMember writes.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDROLE};
		}

		protected internal AleaRoleSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Only m_IDRole is reset after base.Clear; m_ID stays, so the object keeps its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDRole = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value goes to its column's index in dt; a missing column gives IndexOf -1 and
			// the write throws IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
		}

		/// <summary>
		/// Update runs only for a valid object that is checked out or new; false means that Update
		/// failed, and all other cases return true.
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
				return m_ID;
			}
		}

		public AleaRoleSettings Parent
		{
			get
			{
				OnAccess();
				return (AleaRoleSettings)(m_Parent);
			}
		}

		public AleaRoleSettingHistories History
		{
			get
			{
				// Each read goes through the factory; no histories reference is kept in this
				// class.
				return this.Root().Factory.CreateAleaRoleSettingHistories(this.Root(), this);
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
				// CanChange(true) is false the new IDRole is discarded silently.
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
	}
}
