/*
 * Holds one stored change record of a manual user. RefreshMember copies the record's columns from
 * a DataRow into private fields. Every public property first calls GetMembers while Loaded is
 * false, then returns its field. Columns that may be DBNull become null strings; the others are
 * cast or converted directly.
 */
using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is a History (i.e., change record) for the SsoManualUser entity (table).
	/// </summary>
	public class SsoManualUserHistory : HistoryBase
	{

		private System.Guid m_ID;
		private string m_Name;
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


		/// <summary>
		/// Constructs an instance of this entity history
		/// </summary>
		internal SsoManualUserHistory(DataObjectBase Parent) : base(Parent)
		{}


/// <summary>
/// ID, Name, PasswordDate and BadLoginCount are read without a DBNull check, so a null in Name,
/// PasswordDate or BadLoginCount makes the cast or conversion throw InvalidCastException.
/// </summary>
internal override void RefreshMember(DataRow dr)
{
m_ID = DWConvertion.ToGuid(dr["ID"]);
m_Name = (string) dr["Name"];
// Optional text columns map DBNull to null, not to an empty string, so callers must check for
// null.
if(!(dr["Description"] is DBNull))
{
m_Description = (string) dr["Description"];
}
else
{
m_Description = null;
}
if(!(dr["Password"] is DBNull))
{
m_Password = (string) dr["Password"];
}
else
{
m_Password = null;
}
// Direct unboxing requires the column value to be a DateTime; any other type throws
// InvalidCastException.
m_PasswordDate = (DateTime)dr["PasswordDate"];
m_ForcePasswordChange = DWConvertion.ToBoolean(dr["ForcePasswordChange"]);
m_PasswordLifetimeCheckDisabled = DWConvertion.ToBoolean(dr["PasswordLifetimeCheckDisabled"]);
m_AccountDisabled = DWConvertion.ToBoolean(dr["AccountDisabled"]);
// Convert.ToInt32 accepts other numeric column types, e.g. a 64-bit value of 3 becomes 3, and
// throws OverflowException when the value lies outside the int range.
m_BadLoginCount = Convert.ToInt32(dr["BadLoginCount"]);
if(!(dr["PasswordHistory"] is DBNull))
{
m_PasswordHistory = (string) dr["PasswordHistory"];
}
else
{
m_PasswordHistory = null;
}
if(!(dr["Culture"] is DBNull))
{
m_Culture = (string) dr["Culture"];
}
else
{
m_Culture = null;
}
if(!(dr["UserSecurity"] is DBNull))
{
m_UserSecurity = (string) dr["UserSecurity"];
}
else
{
m_UserSecurity = null;
}
if(!(dr["Validity"] is DBNull))
{
m_Validity = (string) dr["Validity"];
}
else
{
m_Validity = null;
}
}


//Member properties

		public System.Guid ID
		{
			get
			{
				// The first property read triggers the load; later reads return the stored field
				// while Loaded remains true.
				if(!Loaded) GetMembers();
				return m_ID;
			}
		}

		public string Name
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_Name;
			}
		}

		public string Description
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_Description;
			}
		}

		public string Password
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_Password;
			}
		}

		public DateTime PasswordDate
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_PasswordDate;
			}
		}

		public bool ForcePasswordChange
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_ForcePasswordChange;
			}
		}

		public bool PasswordLifetimeCheckDisabled
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_PasswordLifetimeCheckDisabled;
			}
		}

		public bool AccountDisabled
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_AccountDisabled;
			}
		}

		public int BadLoginCount
		{
			get
			{
				// Like every getter here, this returns the type's default (0) only if the load
				// leaves the field unset.
				if(!Loaded) GetMembers();
				return m_BadLoginCount;
			}
		}

		public string PasswordHistory
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_PasswordHistory;
			}
		}

		public string Culture
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_Culture;
			}
		}

		public string UserSecurity
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_UserSecurity;
			}
		}

		public string Validity
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_Validity;
			}
		}

	}
}
