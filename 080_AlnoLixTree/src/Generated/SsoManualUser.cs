// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoManualUser</c> represents a SsoManualUser.
	/// </summary>
	public partial class SsoManualUser : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text, so ObjectName() and ObjectType() agree for
		/// users.
		/// </summary>
		internal const string CLASSNAME = "SsoManualUser";
		internal const string OBJECT_TYPE = "SsoManualUser";
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// DataMembers and UpdateMember use these constants, but RefreshMember spells the thirteen
		/// column names as literals, so a rename has to touch both.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_PASSWORD = "Password";
		internal const string MEMBER_PASSWORDDATE = "PasswordDate";
		internal const string MEMBER_FORCEPASSWORDCHANGE = "ForcePasswordChange";
		internal const string MEMBER_PASSWORDLIFETIMECHECKDISABLED = "PasswordLifetimeCheckDisabled";
		internal const string MEMBER_ACCOUNTDISABLED = "AccountDisabled";
		internal const string MEMBER_BADLOGINCOUNT = "BadLoginCount";
		internal const string MEMBER_PASSWORDHISTORY = "PasswordHistory";
		internal const string MEMBER_CULTURE = "Culture";
		internal const string MEMBER_USERSECURITY = "UserSecurity";
		internal const string MEMBER_VALIDITY = "Validity";

		private Guid m_ID;
		/// <summary>
		/// m_Name starts as an empty string for a fresh object, but Clear and a DBNull Name column
		/// set it to null. IdentificationName can therefore return either "" or null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_Password;
		private DateTime m_PasswordDate;
		private bool m_ForcePasswordChange;
		private bool m_PasswordLifetimeCheckDisabled;
		private bool m_AccountDisabled;
		private int m_BadLoginCount;
		private string m_PasswordHistory;
		private string m_Culture;
		private string m_UserSecurity;
		private string m_Validity;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_Password
		{
			get { return MEMBER_PASSWORD; }
		}

		public static string Property_PasswordDate
		{
			get { return MEMBER_PASSWORDDATE; }
		}

		public static string Property_ForcePasswordChange
		{
			get { return MEMBER_FORCEPASSWORDCHANGE; }
		}

		public static string Property_PasswordLifetimeCheckDisabled
		{
			get { return MEMBER_PASSWORDLIFETIMECHECKDISABLED; }
		}

		public static string Property_AccountDisabled
		{
			get { return MEMBER_ACCOUNTDISABLED; }
		}

		public static string Property_BadLoginCount
		{
			get { return MEMBER_BADLOGINCOUNT; }
		}

		public static string Property_PasswordHistory
		{
			get { return MEMBER_PASSWORDHISTORY; }
		}

		public static string Property_Culture
		{
			get { return MEMBER_CULTURE; }
		}

		public static string Property_UserSecurity
		{
			get { return MEMBER_USERSECURITY; }
		}

		public static string Property_Validity
		{
			get { return MEMBER_VALIDITY; }
		}

		/// <summary>
		/// Lists all thirteen columns in field order, in a new collection on each call.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_PASSWORD, MEMBER_PASSWORDDATE, MEMBER_FORCEPASSWORDCHANGE, MEMBER_PASSWORDLIFETIMECHECKDISABLED, MEMBER_ACCOUNTDISABLED, MEMBER_BADLOGINCOUNT, MEMBER_PASSWORDHISTORY, MEMBER_CULTURE, MEMBER_USERSECURITY, MEMBER_VALIDITY};
		}

		protected internal SsoManualUser(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Unlike the other Sso classes here, the display name is the user's Name rather than the
		/// id text; MakeNameUnique returns false for users.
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
		/// m_ID is kept. Every other member is reset to null, DateTime.MinValue, false or 0, so
		/// Name becomes null here, not the "" it had at construction.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = default(string);
			m_Description = default(string);
			m_Password = default(string);
			m_PasswordDate = default(DateTime);
			m_ForcePasswordChange = default(bool);
			m_PasswordLifetimeCheckDisabled = default(bool);
			m_AccountDisabled = default(bool);
			m_BadLoginCount = default(int);
			m_PasswordHistory = default(string);
			m_Culture = default(string);
			m_UserSecurity = default(string);
			m_Validity = default(string);
		}

		/// <summary>
		/// DBNull maps strings to null, PasswordDate to DateTime.MinValue, the three flags to false
		/// and BadLoginCount to 0. After loading, a NULL column cannot be told apart from a stored
		/// MinValue, false or 0.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_Password = dr["Password"] is DBNull ? null : dr["Password"].ToString();
			// Convert.ToDateTime throws FormatException when the column holds a string that is not
			// a date.
			this.m_PasswordDate = dr["PasswordDate"] is DBNull ? DateTime.MinValue : Convert.ToDateTime(dr["PasswordDate"]);
			this.m_ForcePasswordChange = dr["ForcePasswordChange"] is DBNull ? false : DWConvertion.ToBoolean(dr["ForcePasswordChange"]);
			this.m_PasswordLifetimeCheckDisabled = dr["PasswordLifetimeCheckDisabled"] is DBNull ? false : DWConvertion.ToBoolean(dr["PasswordLifetimeCheckDisabled"]);
			this.m_AccountDisabled = dr["AccountDisabled"] is DBNull ? false : DWConvertion.ToBoolean(dr["AccountDisabled"]);
			// Convert.ToInt32 throws OverflowException for values outside the int range; a stored
			// 3000000000, for example, cannot be loaded.
			this.m_BadLoginCount = dr["BadLoginCount"] is DBNull ? 0 : Convert.ToInt32(dr["BadLoginCount"]);
			this.m_PasswordHistory = dr["PasswordHistory"] is DBNull ? null : dr["PasswordHistory"].ToString();
			this.m_Culture = dr["Culture"] is DBNull ? null : dr["Culture"].ToString();
			this.m_UserSecurity = dr["UserSecurity"] is DBNull ? null : dr["UserSecurity"].ToString();
			this.m_Validity = dr["Validity"] is DBNull ? null : dr["Validity"].ToString();
		}

		/// <summary>
		/// Fields are written back as held. A PasswordDate that was NULL in the row goes out as
		/// DateTime.MinValue, not DBNull. Every listed column must exist in dt, or IndexOf returns
		/// -1 and the write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORD)] = m_Password;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDDATE)] = m_PasswordDate;
			arr[dt.Columns.IndexOf(MEMBER_FORCEPASSWORDCHANGE)] = m_ForcePasswordChange;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDLIFETIMECHECKDISABLED)] = m_PasswordLifetimeCheckDisabled;
			arr[dt.Columns.IndexOf(MEMBER_ACCOUNTDISABLED)] = m_AccountDisabled;
			arr[dt.Columns.IndexOf(MEMBER_BADLOGINCOUNT)] = m_BadLoginCount;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDHISTORY)] = m_PasswordHistory;
			arr[dt.Columns.IndexOf(MEMBER_CULTURE)] = m_Culture;
			arr[dt.Columns.IndexOf(MEMBER_USERSECURITY)] = m_UserSecurity;
			arr[dt.Columns.IndexOf(MEMBER_VALIDITY)] = m_Validity;
		}

		/// <summary>
		/// Saves only this object, and only when it is valid and either checked out or new. The
		/// result is false only when Update(throwException) fails; otherwise it is true.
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
		/// Reads m_ID with no OnAccess call, unlike Name and the other members.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public SsoManualUsers Parent
		{
			get
			{
				OnAccess();
				return (SsoManualUsers)(m_Parent);
			}
		}

		/// <summary>
		/// The factory is asked for a new history collection on each read.
		/// </summary>
		public SsoManualUserHistories History
		{
			get
			{
				return this.Root().Factory.CreateSsoManualUserHistories(this.Root(), this);
			}
		}

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			// OnAccess runs first only if Root().AllowSetterToRefreshMember is set. When
			// CanChange(true) is false, the new name is silently dropped. Null and names already
			// used by other users are accepted here.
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

		public string Password
		{
			get
			{
				OnAccess();
				return m_Password;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Password = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// DateTime.MinValue here stands for a NULL column, as mapped by RefreshMember; the setter
		/// stores any date unchanged.
		/// </summary>
		public DateTime PasswordDate
		{
			get
			{
				OnAccess();
				return m_PasswordDate;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PasswordDate = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// A new user starts with false, the field default, and Clear or a NULL column sets it back
		/// to false.
		/// </summary>
		public bool ForcePasswordChange
		{
			get
			{
				OnAccess();
				return m_ForcePasswordChange;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ForcePasswordChange = value;
					SetChanged();
				}
			}
		}

		public bool PasswordLifetimeCheckDisabled
		{
			get
			{
				OnAccess();
				return m_PasswordLifetimeCheckDisabled;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PasswordLifetimeCheckDisabled = value;
					SetChanged();
				}
			}
		}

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
		/// The setter accepts any int, negatives included. This class neither increments nor
		/// compares the count.
		/// </summary>
		public int BadLoginCount
		{
			get
			{
				OnAccess();
				return m_BadLoginCount;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_BadLoginCount = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Kept as the single string read from the column; this class does not split or parse it.
		/// </summary>
		public string PasswordHistory
		{
			get
			{
				OnAccess();
				return m_PasswordHistory;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PasswordHistory = value;
					SetChanged();
				}
			}
		}

		public string Culture
		{
			get
			{
				OnAccess();
				return m_Culture;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Culture = value;
					SetChanged();
				}
			}
		}

		public string UserSecurity
		{
			get
			{
				OnAccess();
				return m_UserSecurity;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UserSecurity = value;
					SetChanged();
				}
			}
		}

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
