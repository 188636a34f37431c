// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoCustomUserManualGroup</c> represents a SsoCustomUserManualGroup.
	/// </summary>
	public partial class SsoCustomUserManualGroup : DataObjectBase
	{
		/// <summary>
		/// ObjectName and ObjectType give the same text for this type, and OBJECTGROUP_SSO makes
		/// IsSsoMember return true.
		/// </summary>
		internal const string CLASSNAME = "SsoCustomUserManualGroup";
		internal const string OBJECT_TYPE = "SsoCustomUserManualGroup";
		internal const bool OBJECTGROUP_SSO = true;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDCUSTOMUSER = "IDCustomUser";
		internal const string MEMBER_IDMANUALGROUP = "IDManualGroup";

		/// <summary>
		/// Besides its own m_ID the object holds two Guid references, read from and written to the
		/// IDCustomUser and IDManualGroup columns.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDCustomUser;
		private Guid m_IDManualGroup;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDCustomUser
		{
			get { return MEMBER_IDCUSTOMUSER; }
		}

		public static string Property_IDManualGroup
		{
			get { return MEMBER_IDMANUALGROUP; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDCUSTOMUSER, MEMBER_IDMANUALGROUP};
		}

		protected internal SsoCustomUserManualGroup(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Uses the Guid text as the name; the collection's name lookup upper-cases both sides, so
		/// the Guid string in either letter case finds this member.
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
		/// m_ID is left alone so the object keeps its identity, and only the two references are
		/// reset to Guid.Empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDCustomUser = default(Guid);
			m_IDManualGroup = default(Guid);
		}

		/// <summary>
		/// All three columns go through DWConvertion.ToGuid, and there is no DBNull test of its own
		/// here.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDCustomUser = DWConvertion.ToGuid(dr["IDCustomUser"]);
			this.m_IDManualGroup = DWConvertion.ToGuid(dr["IDManualGroup"]);
		}

		/// <summary>
		/// Writes by column index found in dt, so arr has to match dt's layout; a column absent
		/// from dt gives index -1 and the write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDCUSTOMUSER)] = m_IDCustomUser;
			arr[dt.Columns.IndexOf(MEMBER_IDMANUALGROUP)] = m_IDManualGroup;
		}

		/// <summary>
		/// Saves only when the object is valid and either checked out or new; otherwise it returns
		/// true, and false comes only from a failed Update.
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
		/// Reads m_ID without calling OnAccess, unlike the other getters in this class.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public SsoCustomUserManualGroups Parent
		{
			get
			{
				OnAccess();
				return (SsoCustomUserManualGroups)(m_Parent);
			}
		}

		public SsoCustomUserManualGroupHistories History
		{
			get
			{
				return this.Root().Factory.CreateSsoCustomUserManualGroupHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// The setter calls OnAccess only if the Root allows setters to refresh members, and it
		/// keeps the value and marks the object changed only when CanChange(true) passes;
		/// IDManualGroup below works the same way.
		/// </summary>
		public Guid IDCustomUser
		{
			get
			{
				OnAccess();
				return m_IDCustomUser;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDCustomUser = value;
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
	}
}
