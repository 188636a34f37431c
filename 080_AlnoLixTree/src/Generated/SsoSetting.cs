// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoSetting</c> represents a SsoSetting.
	/// </summary>
	public partial class SsoSetting : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE share the same text; ObjectName returns the first, ObjectType
		/// the second.
		/// </summary>
		internal const string CLASSNAME = "SsoSetting";
		internal const string OBJECT_TYPE = "SsoSetting";
		/// <summary>
		/// True makes IsSsoMember report this type as part of the SSO group.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// These names are the column names used by DataMembers, UpdateMember and the Property_
		/// getters; RefreshMember spells the same names as literals, so both must change together.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_SSOGUID = "SSOGuid";
		internal const string MEMBER_TICKETTIMEOUT = "TicketTimeout";
		internal const string MEMBER_PASSWORDMINIMUMLENGTH = "PasswordMinimumLength";
		internal const string MEMBER_PASSWORDMAXIMUMLENGTH = "PasswordMaximumLength";
		internal const string MEMBER_PASSWORDLIFETIME = "PasswordLifeTime";
		internal const string MEMBER_PASSWORDMAXIMUMHISTORYSIZE = "PasswordMaximumHistorySize";
		internal const string MEMBER_MAXIMUMBADLOGINS = "MaximumBadLogins";
		internal const string MEMBER_MAXIMUMREPEATEDCHARS = "MaximumRepeatedChars";
		internal const string MEMBER_PASSWORDCASESENSITIVE = "PasswordCaseSensitive";
		internal const string MEMBER_USELOWERCHAR = "UseLowerChar";
		internal const string MEMBER_USERUPPERCHAR = "UserUpperChar";
		internal const string MEMBER_USENUMBERCHAR = "UseNumberChar";
		internal const string MEMBER_USESPECIALCHAR = "UseSpecialChar";
		internal const string MEMBER_ALLOWNAMEASPASSWORD = "AllowNameAsPassword";
		internal const string MEMBER_DISABLEPASSWORDPOLICY = "DisablePasswordPolicy";

		/// <summary>
		/// m_ID holds the identity and is the only field Clear does not reset.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// A new object starts with an empty Name, but Clear and a DBNull Name column both set it
		/// to null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private Guid m_SSOGuid;
		/// <summary>
		/// The seven int fields read 0 when their column is DBNull, so a stored null and a stored 0
		/// look the same here.
		/// </summary>
		private int m_TicketTimeout;
		private int m_PasswordMinimumLength;
		private int m_PasswordMaximumLength;
		private int m_PasswordLifeTime;
		private int m_PasswordMaximumHistorySize;
		private int m_MaximumBadLogins;
		private int m_MaximumRepeatedChars;
		/// <summary>
		/// The seven bool fields read false for a DBNull column and go through
		/// DWConvertion.ToBoolean otherwise.
		/// </summary>
		private bool m_PasswordCaseSensitive;
		private bool m_UseLowerChar;
		private bool m_UserUpperChar;
		private bool m_UseNumberChar;
		private bool m_UseSpecialChar;
		private bool m_AllowNameAsPassword;
		private bool m_DisablePasswordPolicy;

		/// <summary>
		/// Each Property_ getter returns its MEMBER_ constant, that is the column name; for example
		/// Property_TicketTimeout gives "TicketTimeout".
		/// </summary>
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

		public static string Property_SSOGuid
		{
			get { return MEMBER_SSOGUID; }
		}

		public static string Property_TicketTimeout
		{
			get { return MEMBER_TICKETTIMEOUT; }
		}

		public static string Property_PasswordMinimumLength
		{
			get { return MEMBER_PASSWORDMINIMUMLENGTH; }
		}

		public static string Property_PasswordMaximumLength
		{
			get { return MEMBER_PASSWORDMAXIMUMLENGTH; }
		}

		public static string Property_PasswordLifeTime
		{
			get { return MEMBER_PASSWORDLIFETIME; }
		}

		public static string Property_PasswordMaximumHistorySize
		{
			get { return MEMBER_PASSWORDMAXIMUMHISTORYSIZE; }
		}

		public static string Property_MaximumBadLogins
		{
			get { return MEMBER_MAXIMUMBADLOGINS; }
		}

		public static string Property_MaximumRepeatedChars
		{
			get { return MEMBER_MAXIMUMREPEATEDCHARS; }
		}

		public static string Property_PasswordCaseSensitive
		{
			get { return MEMBER_PASSWORDCASESENSITIVE; }
		}

		public static string Property_UseLowerChar
		{
			get { return MEMBER_USELOWERCHAR; }
		}

		public static string Property_UserUpperChar
		{
			get { return MEMBER_USERUPPERCHAR; }
		}

		public static string Property_UseNumberChar
		{
			get { return MEMBER_USENUMBERCHAR; }
		}

		public static string Property_UseSpecialChar
		{
			get { return MEMBER_USESPECIALCHAR; }
		}

		public static string Property_AllowNameAsPassword
		{
			get { return MEMBER_ALLOWNAMEASPASSWORD; }
		}

		public static string Property_DisablePasswordPolicy
		{
			get { return MEMBER_DISABLEPASSWORDPOLICY; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Builds a fresh StringCollection of all eighteen member names on each call, so a
			// caller may change it without affecting later calls.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_SSOGUID, MEMBER_TICKETTIMEOUT, MEMBER_PASSWORDMINIMUMLENGTH, MEMBER_PASSWORDMAXIMUMLENGTH, MEMBER_PASSWORDLIFETIME, MEMBER_PASSWORDMAXIMUMHISTORYSIZE, MEMBER_MAXIMUMBADLOGINS, MEMBER_MAXIMUMREPEATEDCHARS, MEMBER_PASSWORDCASESENSITIVE, MEMBER_USELOWERCHAR, MEMBER_USERUPPERCHAR, MEMBER_USENUMBERCHAR, MEMBER_USESPECIALCHAR, MEMBER_ALLOWNAMEASPASSWORD, MEMBER_DISABLEPASSWORDPOLICY};
		}

		/// <summary>
		/// Only passes parent and read-only flag to the base; all fields keep their initial values
		/// until RefreshMember or a setter changes them.
		/// </summary>
		protected internal SsoSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Sets the identity directly, without OnAccess, CanChange or SetChanged, unlike the
		/// property setters.
		/// </summary>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		/// <summary>
		/// The identity column is ID, the same name RefreshMember reads the Guid from.
		/// </summary>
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
		/// A setting is named by m_Name, so this can return null after a DBNull Name or Clear, and
		/// "" for a fresh object.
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

		protected internal override void Clear()
		{
			// base.Clear runs first, then every member but m_ID is set to its default: null
			// strings, Guid.Empty, 0 and false.
			base.Clear();
			m_Name = default(string);
			m_Description = default(string);
			m_SSOGuid = default(Guid);
			m_TicketTimeout = default(int);
			m_PasswordMinimumLength = default(int);
			m_PasswordMaximumLength = default(int);
			m_PasswordLifeTime = default(int);
			m_PasswordMaximumHistorySize = default(int);
			m_MaximumBadLogins = default(int);
			m_MaximumRepeatedChars = default(int);
			m_PasswordCaseSensitive = default(bool);
			m_UseLowerChar = default(bool);
			m_UserUpperChar = default(bool);
			m_UseNumberChar = default(bool);
			m_UseSpecialChar = default(bool);
			m_AllowNameAsPassword = default(bool);
			m_DisablePasswordPolicy = default(bool);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// ID and SSOGuid go through DWConvertion.ToGuid with no DBNull check here, while the
			// other columns test for DBNull first.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_SSOGuid = DWConvertion.ToGuid(dr["SSOGuid"]);
			// Convert.ToInt32 throws OverflowException for a value beyond the int range, e.g.
			// 3000000000 from a 64-bit column, and rounds a fractional value to the nearest even
			// integer, e.g. 2.5 to 2.
			this.m_TicketTimeout = dr["TicketTimeout"] is DBNull ? 0 : Convert.ToInt32(dr["TicketTimeout"]);
			this.m_PasswordMinimumLength = dr["PasswordMinimumLength"] is DBNull ? 0 : Convert.ToInt32(dr["PasswordMinimumLength"]);
			this.m_PasswordMaximumLength = dr["PasswordMaximumLength"] is DBNull ? 0 : Convert.ToInt32(dr["PasswordMaximumLength"]);
			this.m_PasswordLifeTime = dr["PasswordLifeTime"] is DBNull ? 0 : Convert.ToInt32(dr["PasswordLifeTime"]);
			this.m_PasswordMaximumHistorySize = dr["PasswordMaximumHistorySize"] is DBNull ? 0 : Convert.ToInt32(dr["PasswordMaximumHistorySize"]);
			this.m_MaximumBadLogins = dr["MaximumBadLogins"] is DBNull ? 0 : Convert.ToInt32(dr["MaximumBadLogins"]);
			this.m_MaximumRepeatedChars = dr["MaximumRepeatedChars"] is DBNull ? 0 : Convert.ToInt32(dr["MaximumRepeatedChars"]);
			// Any non-DBNull value is handed to DWConvertion.ToBoolean; DBNull gives false.
			this.m_PasswordCaseSensitive = dr["PasswordCaseSensitive"] is DBNull ? false : DWConvertion.ToBoolean(dr["PasswordCaseSensitive"]);
			this.m_UseLowerChar = dr["UseLowerChar"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseLowerChar"]);
			this.m_UserUpperChar = dr["UserUpperChar"] is DBNull ? false : DWConvertion.ToBoolean(dr["UserUpperChar"]);
			this.m_UseNumberChar = dr["UseNumberChar"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseNumberChar"]);
			this.m_UseSpecialChar = dr["UseSpecialChar"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseSpecialChar"]);
			this.m_AllowNameAsPassword = dr["AllowNameAsPassword"] is DBNull ? false : DWConvertion.ToBoolean(dr["AllowNameAsPassword"]);
			this.m_DisablePasswordPolicy = dr["DisablePasswordPolicy"] is DBNull ? false : DWConvertion.ToBoolean(dr["DisablePasswordPolicy"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Fields are written by column name, so the order of dt's columns does not matter; a
			// column missing from dt makes IndexOf return -1 and the write throw
			// IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			// A null Name or Description is put into arr as null, not as DBNull.
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_SSOGUID)] = m_SSOGuid;
			arr[dt.Columns.IndexOf(MEMBER_TICKETTIMEOUT)] = m_TicketTimeout;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDMINIMUMLENGTH)] = m_PasswordMinimumLength;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDMAXIMUMLENGTH)] = m_PasswordMaximumLength;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDLIFETIME)] = m_PasswordLifeTime;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDMAXIMUMHISTORYSIZE)] = m_PasswordMaximumHistorySize;
			arr[dt.Columns.IndexOf(MEMBER_MAXIMUMBADLOGINS)] = m_MaximumBadLogins;
			arr[dt.Columns.IndexOf(MEMBER_MAXIMUMREPEATEDCHARS)] = m_MaximumRepeatedChars;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDCASESENSITIVE)] = m_PasswordCaseSensitive;
			arr[dt.Columns.IndexOf(MEMBER_USELOWERCHAR)] = m_UseLowerChar;
			arr[dt.Columns.IndexOf(MEMBER_USERUPPERCHAR)] = m_UserUpperChar;
			arr[dt.Columns.IndexOf(MEMBER_USENUMBERCHAR)] = m_UseNumberChar;
			arr[dt.Columns.IndexOf(MEMBER_USESPECIALCHAR)] = m_UseSpecialChar;
			arr[dt.Columns.IndexOf(MEMBER_ALLOWNAMEASPASSWORD)] = m_AllowNameAsPassword;
			arr[dt.Columns.IndexOf(MEMBER_DISABLEPASSWORDPOLICY)] = m_DisablePasswordPolicy;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Saves only a valid object that is checked out or new; otherwise it returns true
			// without calling Update, so true does not mean anything was written.
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					// throwException is passed to Update unchanged, and a false result is returned
					// as false.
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
				// ID skips OnAccess, so it gives the current m_ID even where the other getters
				// would first call OnAccess.
				return m_ID;
			}
		}

		/// <summary>
		/// OnAccess runs before m_Parent is cast.
		/// </summary>
		public SsoSettings Parent
		{
			get
			{
				OnAccess();
				// Throws InvalidCastException if m_Parent is not a SsoSettings.
				return (SsoSettings)(m_Parent);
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
				// The root's AllowSetterToRefreshMember decides whether OnAccess runs before the
				// assignment.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange(true) is false the new value is not stored and SetChanged is not
				// called, with no error raised here.
				if ((CanChange(true)))
				{
					this.m_Name = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Unlike Name, this field starts as null on a new object.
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

		/// <summary>
		/// Filled by RefreshMember through DWConvertion.ToGuid like ID, but setting it does not
		/// change the identity held in m_ID.
		/// </summary>
		public Guid SSOGuid
		{
			get
			{
				OnAccess();
				return m_SSOGuid;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_SSOGuid = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Values pass through unchecked; zero or a negative number is stored as given.
		/// </summary>
		public int TicketTimeout
		{
			get
			{
				OnAccess();
				return m_TicketTimeout;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_TicketTimeout = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The setter does not compare this with PasswordMaximumLength, so a minimum above the
		/// maximum is stored as given.
		/// </summary>
		public int PasswordMinimumLength
		{
			get
			{
				OnAccess();
				return m_PasswordMinimumLength;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PasswordMinimumLength = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Likewise unchecked against PasswordMinimumLength; 0 is what a DBNull column gives.
		/// </summary>
		public int PasswordMaximumLength
		{
			get
			{
				OnAccess();
				return m_PasswordMaximumLength;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PasswordMaximumLength = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The int is stored as given; neither getter nor setter converts it.
		/// </summary>
		public int PasswordLifeTime
		{
			get
			{
				OnAccess();
				return m_PasswordLifeTime;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PasswordLifeTime = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// A DBNull column reads as 0, the same as an explicit 0; the setter accepts any int.
		/// </summary>
		public int PasswordMaximumHistorySize
		{
			get
			{
				OnAccess();
				return m_PasswordMaximumHistorySize;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PasswordMaximumHistorySize = value;
					SetChanged();
				}
			}
		}

		public int MaximumBadLogins
		{
			get
			{
				OnAccess();
				return m_MaximumBadLogins;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_MaximumBadLogins = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Any int, including negative values, is stored; nothing here clamps it to a range.
		/// </summary>
		public int MaximumRepeatedChars
		{
			get
			{
				OnAccess();
				return m_MaximumRepeatedChars;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_MaximumRepeatedChars = value;
					SetChanged();
				}
			}
		}

		public bool PasswordCaseSensitive
		{
			get
			{
				OnAccess();
				return m_PasswordCaseSensitive;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PasswordCaseSensitive = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// false is also what a DBNull column reads as, so a missing flag and an explicit false
		/// look the same.
		/// </summary>
		public bool UseLowerChar
		{
			get
			{
				OnAccess();
				return m_UseLowerChar;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseLowerChar = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Property, field, column constant and RefreshMember literal all share this spelling, so
		/// renaming one without the others breaks the column lookup.
		/// </summary>
		public bool UserUpperChar
		{
			get
			{
				OnAccess();
				return m_UserUpperChar;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UserUpperChar = value;
					SetChanged();
				}
			}
		}

		public bool UseNumberChar
		{
			get
			{
				OnAccess();
				return m_UseNumberChar;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseNumberChar = value;
					SetChanged();
				}
			}
		}

		public bool UseSpecialChar
		{
			get
			{
				OnAccess();
				return m_UseSpecialChar;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseSpecialChar = value;
					SetChanged();
				}
			}
		}

		public bool AllowNameAsPassword
		{
			get
			{
				OnAccess();
				return m_AllowNameAsPassword;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AllowNameAsPassword = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// As with every setter, the value is kept only if CanChange(true) allows it, and
		/// SetChanged then marks the change.
		/// </summary>
		public bool DisablePasswordPolicy
		{
			get
			{
				OnAccess();
				return m_DisablePasswordPolicy;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DisablePasswordPolicy = value;
					SetChanged();
				}
			}
		}
	}
}
