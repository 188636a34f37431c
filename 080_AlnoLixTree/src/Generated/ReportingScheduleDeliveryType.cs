// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingScheduleDeliveryType</c> represents a ReportingScheduleDeliveryType.
	/// </summary>
	public partial class ReportingScheduleDeliveryType : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingScheduleDeliveryType";
		internal const string OBJECT_TYPE = "ReportingScheduleDeliveryType";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";

		private Guid m_ID;
		/// <summary>
		/// Starts as an empty string, but Clear and a DBNull Name column both leave null here, so
		/// readers of Name must handle null.
		/// </summary>
		private string m_Name = "";

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME};
		}

		protected internal ReportingScheduleDeliveryType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Here the display name is Name, read after OnAccess, rather than the Guid text used by
		/// Guid-keyed classes.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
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
		/// Only Name is reset, to null and not to the initial empty string; m_ID stays.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
		}

		/// <summary>
		/// Writes ID and Name at their column positions in arr. A missing column makes IndexOf
		/// return -1, and the write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				// Saves only a valid object that is checked out or new; everything else returns
				// true unchanged.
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

		public ReportingScheduleDeliveryTypes Parent
		{
			get
			{
				OnAccess();
				return (ReportingScheduleDeliveryTypes)(m_Parent);
			}
		}

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// A refused CanChange(true) drops the new name without an error; otherwise
				// SetChanged marks the object.
				if ((CanChange(true)))
				{
					this.m_Name = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Gets the Guid from an enum
		/// </summary>
		public static Guid GetEnumID(EReportingScheduleDeliveryType enumKey)
		{
			// Guid.Empty is the result whenever no matching attribute is found.
			Guid newGuid = Guid.Empty;
			// Enum members are public static fields, so the lookup uses the member name. An
			// undefined value such as 7 prints as "7", and a combination of flags prints as "A,
			// B". Neither names a field, so fi is null and Guid.Empty is returned.
			System.Reflection.FieldInfo fi = enumKey.GetType().GetField(enumKey.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
			if (fi != null)
			{
				foreach (object att in fi.GetCustomAttributes(false))
				{
					// The attribute type must match exactly, so a subclass of
					// EnumMetaIdentificationAttribute is skipped. Only the first exact match is
					// used.
					if (att.GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						newGuid = new Guid(((EnumMetaIdentificationAttribute)att).ID);
						break;
					}
				}
			}
			return newGuid;
		}
			}
}
