// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationParticipationEquity</c> represents a ApplicationParticipationEquity.
	/// </summary>
	public partial class ApplicationParticipationEquity : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE carry the same text. ObjectName returns the first and
		/// ObjectType the second.
		/// </summary>
		internal const string CLASSNAME = "ApplicationParticipationEquity";
		internal const string OBJECT_TYPE = "ApplicationParticipationEquity";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		/// <summary>
		/// IDPartChange is the only data column besides the key. DataMembers lists only these two
		/// names.
		/// </summary>
		internal const string MEMBER_IDPARTCHANGE = "IDPartChange";

		private Guid m_ID;
		private Guid m_IDPartChange;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDPartChange
		{
			get { return MEMBER_IDPARTCHANGE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Returns a new collection on each call, holding just the key and IDPartChange.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPARTCHANGE};
		}

		protected internal ApplicationParticipationEquity(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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

		protected internal override void Clear()
		{
			base.Clear();
			// m_ID is left out here, so a cleared object keeps its key.
			m_IDPartChange = default(Guid);
		}

		/// <summary>
		/// Both columns go through DWConvertion.ToGuid with no DBNull check in this method, and
		/// both must exist in dr.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDPartChange = DWConvertion.ToGuid(dr["IDPartChange"]);
		}

		/// <summary>
		/// A column missing from dt makes IndexOf return -1, and the write then throws
		/// IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPARTCHANGE)] = m_IDPartChange;
		}

		/// <summary>
		/// Saves only a valid object that is checked out or new. It returns false only when Update
		/// fails without throwing.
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
		/// Returns the key without calling OnAccess, unlike IDPartChange.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// The cast throws InvalidCastException when m_Parent is not
		/// ApplicationParticipationEquitys.
		/// </summary>
		public ApplicationParticipationEquitys Parent
		{
			get
			{
				OnAccess();
				return (ApplicationParticipationEquitys)(m_Parent);
			}
		}

		public Guid IDPartChange
		{
			get
			{
				OnAccess();
				return m_IDPartChange;
			}
			// The write happens only when CanChange(true) is true. Otherwise the value is dropped
			// silently.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDPartChange = value;
					SetChanged();
				}
			}
		}
	}
}
