// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationParticipation</c> represents a ApplicationParticipation.
	/// </summary>
	public partial class ApplicationParticipation : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text, returned by ObjectName and ObjectType.
		/// </summary>
		internal const string CLASSNAME = "ApplicationParticipation";
		internal const string OBJECT_TYPE = "ApplicationParticipation";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		/// <summary>
		/// Note the column name IDBookingStore; RefreshMember and UpdateMember both use this exact
		/// name.
		/// </summary>
		internal const string MEMBER_IDBOOKINGSTORE = "IDBookingStore";
		internal const string MEMBER_COMPANY = "Company";

		private Guid m_ID;
		private Guid m_IDBookingStore;
		private string m_Company;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDBookingStore
		{
			get { return MEMBER_IDBOOKINGSTORE; }
		}

		public static string Property_Company
		{
			get { return MEMBER_COMPANY; }
		}

		/// <summary>
		/// Three columns, in declaration order, in a new collection per call.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDBOOKINGSTORE, MEMBER_COMPANY};
		}

		protected internal ApplicationParticipation(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// The display name is m_ID as Guid text, read after OnAccess, since there is no name
		/// column.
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
		/// Resets IDBookingStore to Guid.Empty and Company to null, keeping m_ID.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDBookingStore = default(Guid);
			m_Company = default(string);
		}

		/// <summary>
		/// Company maps DBNull to null; both Guid columns go through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDBookingStore = DWConvertion.ToGuid(dr["IDBookingStore"]);
			this.m_Company = dr["Company"] is DBNull ? null : dr["Company"].ToString();
		}

		/// <summary>
		/// Three values are placed by column index looked up by name; a column absent from dt
		/// throws on the write at index -1.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDBOOKINGSTORE)] = m_IDBookingStore;
			arr[dt.Columns.IndexOf(MEMBER_COMPANY)] = m_Company;
		}

		/// <summary>
		/// Only this record is saved, when it is valid and checked out or new; recursive is unused
		/// and false means Update failed.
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

		public ApplicationParticipations Parent
		{
			get
			{
				OnAccess();
				return (ApplicationParticipations)(m_Parent);
			}
		}

		/// <summary>
		/// Each read builds a new history collection through the factory.
		/// </summary>
		public ApplicationParticipationHistories History
		{
			get
			{
				return this.Root().Factory.CreateApplicationParticipationHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// Raw Guid only; this class has no object lookup for the store.
		/// </summary>
		public Guid IDBookingStore
		{
			get
			{
				OnAccess();
				return m_IDBookingStore;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// The write and SetChanged happen only when CanChange(true) allows; the preceding
				// OnAccess depends on the root's AllowSetterToRefreshMember.
				if ((CanChange(true)))
				{
					this.m_IDBookingStore = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Company is free text; null is accepted and written back as null.
		/// </summary>
		public string Company
		{
			get
			{
				OnAccess();
				return m_Company;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Company = value;
					SetChanged();
				}
			}
		}
	}
}
