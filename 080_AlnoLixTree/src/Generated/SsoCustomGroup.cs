// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoCustomGroup</c> represents a SsoCustomGroup.
	/// </summary>
	public partial class SsoCustomGroup : DataObjectBase
	{
		internal const string CLASSNAME = "SsoCustomGroup";
		internal const string OBJECT_TYPE = "SsoCustomGroup";
		/// <summary>
		/// Returned by IsSsoMember; true here, while SettingValue uses false.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// These constants are the column names for reading and writing rows; RefreshMember repeats
		/// them as literals, so a rename must change both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_SSOTYPE = "SSOType";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ORIGINAL = "Original";
		internal const string MEMBER_IDENTIFIER = "Identifier";
		internal const string MEMBER_ACCOUNTDISABLED = "AccountDisabled";
		internal const string MEMBER_VALIDITY = "Validity";

		private Guid m_ID;
		private Guid m_SSOType;
		/// <summary>
		/// Starts as an empty string, but Clear and a DBNull Name column set it to null, so
		/// IdentificationName and Name can return either.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_Original;
		private string m_Identifier;
		private bool m_AccountDisabled;
		private string m_Validity;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_SSOType
		{
			get { return MEMBER_SSOTYPE; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_Original
		{
			get { return MEMBER_ORIGINAL; }
		}

		public static string Property_Identifier
		{
			get { return MEMBER_IDENTIFIER; }
		}

		public static string Property_AccountDisabled
		{
			get { return MEMBER_ACCOUNTDISABLED; }
		}

		public static string Property_Validity
		{
			get { return MEMBER_VALIDITY; }
		}

		/// <summary>
		/// Eight column names, in the order shared by RefreshMember and UpdateMember.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_SSOTYPE, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ORIGINAL, MEMBER_IDENTIFIER, MEMBER_ACCOUNTDISABLED, MEMBER_VALIDITY};
		}

		protected internal SsoCustomGroup(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Writes the ID field directly, bypassing CanChange and SetChanged.
		/// </summary>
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
		/// The identifying name is Name, read after OnAccess, so it can be empty or null.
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
		/// Clears every data field except m_ID; m_Name becomes null rather than its initial empty
		/// string.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_SSOType = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_Original = default(string);
			m_Identifier = default(string);
			m_AccountDisabled = default(bool);
			m_Validity = default(string);
		}

		/// <summary>
		/// DBNull maps to null for string columns and to false for AccountDisabled; ID and SSOType
		/// go through DWConvertion.ToGuid without a DBNull check here.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_SSOType = DWConvertion.ToGuid(dr["SSOType"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_Original = dr["Original"] is DBNull ? null : dr["Original"].ToString();
			this.m_Identifier = dr["Identifier"] is DBNull ? null : dr["Identifier"].ToString();
			this.m_AccountDisabled = dr["AccountDisabled"] is DBNull ? false : DWConvertion.ToBoolean(dr["AccountDisabled"]);
			this.m_Validity = dr["Validity"] is DBNull ? null : dr["Validity"].ToString();
		}

		/// <summary>
		/// dt needs all eight columns: a missing one makes IndexOf return -1 and the array write
		/// throw.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_SSOTYPE)] = m_SSOType;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ORIGINAL)] = m_Original;
			arr[dt.Columns.IndexOf(MEMBER_IDENTIFIER)] = m_Identifier;
			arr[dt.Columns.IndexOf(MEMBER_ACCOUNTDISABLED)] = m_AccountDisabled;
			arr[dt.Columns.IndexOf(MEMBER_VALIDITY)] = m_Validity;
		}

		/// <summary>
		/// recursive is unused and only this object is saved; the result is false only when Update
		/// fails, so an invalid object, or one neither new nor checked out, still yields true.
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
		/// Returns the field without OnAccess, unlike the other getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public SsoCustomGroups Parent
		{
			get
			{
				OnAccess();
				// Direct cast: a parent that is not SsoCustomGroups throws InvalidCastException.
				return (SsoCustomGroups)(m_Parent);
			}
		}

		/// <summary>
		/// Stored as a bare Guid; nothing here looks up what it refers to.
		/// </summary>
		public Guid SSOType
		{
			get
			{
				OnAccess();
				return m_SSOType;
			}
			// As in every setter here, OnAccess runs first only if the root allows it, and a false
			// CanChange(true) drops the value silently; otherwise SetChanged is called after the
			// write.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_SSOType = value;
					SetChanged();
				}
			}
		}

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			// No check for null, empty or duplicate names is made here; any string is stored once
			// CanChange allows it.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Name = value;
					SetChanged();
				}
			}
		}

		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Description = value;
					SetChanged();
				}
			}
		}

		public string Original
		{
			get
			{
				OnAccess();
				return m_Original;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Original = value;
					SetChanged();
				}
			}
		}

		public string Identifier
		{
			get
			{
				OnAccess();
				return m_Identifier;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Identifier = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// A bool has no null state: a DBNull column loads as false, so false cannot be told apart
		/// from a missing value.
		/// </summary>
		public bool AccountDisabled
		{
			get
			{
				OnAccess();
				return m_AccountDisabled;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AccountDisabled = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Kept as plain text; nothing here parses or checks its format.
		/// </summary>
		public string Validity
		{
			get
			{
				OnAccess();
				return m_Validity;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Validity = value;
					SetChanged();
				}
			}
		}
	}
}
