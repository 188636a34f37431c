/*
 * Represents one stored result type for reporting schedules: an ID, a name, an optional
 * description and an integer Enum value. RefreshMember loads the four columns from a DataRow, and
 * UpdateMember copies them into a row array by column name. Setters store a value only after
 * CanChange agrees, and then call SetChanged. The static GetEnumID turns an
 * EReportingScheduleResultType value into the Guid held by an attribute on that enum member.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.Collections.Specialized;
	using System.ComponentModel;
	using System.Security;

	using AlnoLix.ServerAPI.Security;

	public class ReportingScheduleResultType : DataObjectBase
	{
		#region Constants
		internal new const string CLASSNAME = "ReportingScheduleResultType";
		internal new const string OBJECT_TYPE = CLASSNAME;
		internal new const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These strings address the table's columns in DataMembers, RefreshMember and
		/// UpdateMember, so each must match a real column.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ENUM = "Enum";

		#endregion

		#region members
		private System.Guid m_ID = System.Guid.Empty;
		private string m_Description;
		private int m_Enum;

        /// <summary>
        /// Gets the string-constant containing the column-name from database which is connected to this property. 
        /// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

        /// <summary>
        /// Gets the string-constant containing the column-name from database which is connected to this property. 
        /// </summary>
		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

        /// <summary>
        /// Gets the string-constant containing the column-name from database which is connected to this property. 
        /// </summary>
		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

        /// <summary>
        /// Gets the string-constant containing the column-name from database which is connected to this property. 
        /// </summary>
		public static string Property_Enum
		{
			get { return MEMBER_ENUM; }
		}

		#endregion


		/// <summary>
		/// return all data members contained in this object
		/// </summary>
		/// <returns></returns>
		internal override StringCollection DataMembers()
		{
			return new StringCollection {MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM};
		}




		/// <summary>
		/// Initialised to the empty string, which Clear restores; Description returns to null and
		/// Enum to 0.
		/// </summary>
		private string m_Name = "";


		#region Constructors / init / clear
		protected internal ReportingScheduleResultType(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}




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
			return m_Name;

		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
			if (ID == System.Guid.Empty)
				return;
		}


		protected override bool MakeNameUnique()
		{
			return false;
		}


		protected internal override void Clear()
		{
			base.Clear();

			m_Name = "";
			m_Description = null;
			m_Enum = 0;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}
		#endregion

		#region Management of member
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			// A DBNull Name throws InvalidCastException on this cast, whereas a DBNull Description
			// becomes null; Convert.ToInt32 accepts any numeric Enum column but throws on DBNull.
			m_Name = (string) dr[MEMBER_NAME];

			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string) dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			m_Enum = System.Convert.ToInt32(dr[MEMBER_ENUM]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Slots are located with dt.Columns.IndexOf, so a column absent from dt yields -1 and
			// the write into arr throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;
		}


		protected override void UpdateMemberFinished()
		{
		}




		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (!IsValid)
				return;
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}


		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Update runs only for a valid object that is new or checked out; the method returns
			// false solely when Update fails and true in every other case.
			if (IsValid && (IsCheckedout || IsNew))
				if (!Update(throwException))
					return false;

			return true;
		}
		#endregion

		#region Public Properties


		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ReportingScheduleResultTypes Parent
		{
			get
			{
				OnAccess();
				return (ReportingScheduleResultTypes) m_Parent;
			}
		}

		/// <summary>
		/// Name
		/// </summary>
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
				{
					OnAccess(); //pro aktualizaci z databaze
				}
				// Only when CanChange(true) returns true are the field and the changed flag
				// updated; otherwise the field keeps its value.
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Description
		/// </summary>
		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
				{
					OnAccess(); //pro aktualizaci z databaze
				}
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}

		public int Enum
		{
			get
			{
				OnAccess();
				return m_Enum;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
				{
					OnAccess(); //pro aktualizaci z databaze
				}
				if (CanChange(true))
				{
					m_Enum = value;
					SetChanged();
				}
			}
		}

	#endregion
		/// <summary>
		/// Returns ID GUID of the Reporting result type of a schedule from its enumeration.
		/// </summary>
		/// <param name="enumKey"></param>
		/// <returns></returns>
		public static System.Guid GetEnumID(EReportingScheduleResultType enumKey)
		{
			// The enum member is found by the text of enumKey.ToString(): FTP finds its field, but
			// Email | FTP prints as "Email, FTP", finds none, and the result stays Guid.Empty.
			System.Guid val = System.Guid.Empty;
			System.Type type = enumKey.GetType();
			System.Reflection.FieldInfo memInfo = type.GetField(enumKey.ToString(), System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static);
			if (memInfo != null)
			{
				object[] attributes = memInfo.GetCustomAttributes(false);
				// Only an attribute of exactly type EnumMetaIdentificationAttribute counts, and
				// the first one found gives the Guid through the Guid constructor; without one,
				// Guid.Empty is returned.
				for (int i = 0; i < attributes.Length; i++)
				{
					if (attributes[i].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						val = new System.Guid(((EnumMetaIdentificationAttribute)attributes[i]).ID);
						break;
					}
				}
			}
			return val;
		}
	}
}
