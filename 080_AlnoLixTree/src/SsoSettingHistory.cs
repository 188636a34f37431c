using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using AlnoLix.Tools.Log;
using AlnoLix.Tools.Security;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	///	SsoSettingHistory is read-only history
	/// </summary>
	public class SsoSettingHistory : HistoryBase
	{
		// Domain specific attributes
		private System.Guid m_ID = Guid.Empty;
		/// <summary>
		/// The markers show the column nullability that RefreshMember relies on. NotNull columns
		/// are cast without a DBNull check.
		/// </summary>
		private string m_Name;						//NotNull
		private string m_Description;				//Null
		private System.Guid m_SSOGuid = Guid.Empty;
		private int m_TicketTimeout = 0;				//NotNull
		private int m_PasswordMinimumLength = 0;				//NotNull
		private int m_PasswordMaximumLength = 0;				//NotNull
		private int m_PasswordLifeTime = 0;				//NotNull
		private int m_PasswordMaximumHistorySize = 0;				//NotNull
		private int m_MaximumBadLogins = 0;				//NotNull
		private int m_MaximumRepeatedChars = 0;				//NotNull
		private bool m_PasswordCaseSensitive = false;				//NotNull
		private bool m_UseLowerChar = false;				//NotNull
		private bool m_UserUpperChar = false;				//NotNull
		private bool m_UseNumberChar = false;				//NotNull
		private bool m_UseSpecialChar = false;				//NotNull
		private bool m_AllowNameAsPassword = false;				//NotNull
		private bool m_DisablePasswordPolicy = false;				//NotNull


		/// <summary>
		/// The history is read only. It is only created from a business object.
		/// </summary>
		internal SsoSettingHistory (DataObjectBase Parent)
			: base(Parent)
		{
		}

		
		
		#region Self deserialization

		/// <summary>
		/// Initialize members from database.
		/// </summary>
		/// <param name="dr"></param>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			// A direct string cast, so a DBNull Name would throw InvalidCastException.
			m_Name = (string)dr["Name"];
			// Description is the only nullable text column. DBNull is turned into a C# null.
			if (dr["Description"] is System.DBNull) m_Description = null; else m_Description = (string)dr["Description"];
			m_SSOGuid = AlnoLix.Tools.DWConvertion.ToGuid(dr["SSOGuid"]);
			// Convert.ToInt32 throws on DBNull, which is why these int columns must be NotNull.
			m_TicketTimeout = Convert.ToInt32(dr["TicketTimeout"]);
			m_PasswordMinimumLength = Convert.ToInt32(dr["PasswordMinimumLength"]);
			m_PasswordMaximumLength = Convert.ToInt32(dr["PasswordMaximumLength"]);
			m_PasswordLifeTime = Convert.ToInt32(dr["PasswordLifeTime"]);
			m_PasswordMaximumHistorySize = Convert.ToInt32(dr["PasswordMaximumHistorySize"]);
			m_MaximumBadLogins = Convert.ToInt32(dr["MaximumBadLogins"]);
			m_MaximumRepeatedChars = Convert.ToInt32(dr["MaximumRepeatedChars"]);
			// The flags go through DWConvertion.ToBoolean rather than a cast, so that the
			// database's boolean representation is accepted.
			m_PasswordCaseSensitive = AlnoLix.Tools.DWConvertion.ToBoolean(dr["PasswordCaseSensitive"]);
			m_UseLowerChar = AlnoLix.Tools.DWConvertion.ToBoolean(dr["UseLowerChar"]);
			// The member and column keep the name UserUpperChar as it stands. Renaming either one
			// breaks the mapping.
			m_UserUpperChar = AlnoLix.Tools.DWConvertion.ToBoolean(dr["UserUpperChar"]);
			m_UseNumberChar = AlnoLix.Tools.DWConvertion.ToBoolean(dr["UseNumberChar"]);
			m_UseSpecialChar = AlnoLix.Tools.DWConvertion.ToBoolean(dr["UseSpecialChar"]);
			m_AllowNameAsPassword = AlnoLix.Tools.DWConvertion.ToBoolean(dr["AllowNameAsPassword"]);
			m_DisablePasswordPolicy = AlnoLix.Tools.DWConvertion.ToBoolean(dr["DisablePasswordPolicy"]);
		}


		#endregion
		
		
		#region Properties
		
		/// <summary>
		/// Returns history value for ID.
		/// </summary>
		public System.Guid ID { get { if (!Loaded) GetMembers(); return m_ID; } }
		/// <summary>
		/// Returns history value for Name.
		/// </summary>
		public string Name { get { if (!Loaded) GetMembers(); return m_Name; } }
		/// <summary>
		/// Returns history value for Description.
		/// </summary>
		public string Description { get { if (!Loaded) GetMembers(); return m_Description; } }
		/// <summary>
		/// Returns history value for SSOGuid.
		/// </summary>
		public System.Guid SSOGuid { get { if (!Loaded) GetMembers(); return m_SSOGuid; } }
		/// <summary>
		/// Returns history value for TicketTimeout.
		/// </summary>
		public int TicketTimeout { get { if (!Loaded) GetMembers(); return m_TicketTimeout; } }
		/// <summary>
		/// Returns history value for PasswordMinimumLength.
		/// </summary>
		public int PasswordMinimumLength { get { if (!Loaded) GetMembers(); return m_PasswordMinimumLength; } }
		/// <summary>
		/// Returns history value for PasswordMaximumLength.
		/// </summary>
		public int PasswordMaximumLength { get { if (!Loaded) GetMembers(); return m_PasswordMaximumLength; } }
		/// <summary>
		/// Returns history value for PasswordLifeTime.
		/// </summary>
		public int PasswordLifeTime { get { if (!Loaded) GetMembers(); return m_PasswordLifeTime; } }
		/// <summary>
		/// Returns history value for PasswordMaximumHistorySize.
		/// </summary>
		public int PasswordMaximumHistorySize { get { if (!Loaded) GetMembers(); return m_PasswordMaximumHistorySize; } }
		/// <summary>
		/// Returns history value for MaximumBadLogins.
		/// </summary>
		public int MaximumBadLogins { get { if (!Loaded) GetMembers(); return m_MaximumBadLogins; } }
		/// <summary>
		/// Returns history value for MaximumRepeatedChars.
		/// </summary>
		public int MaximumRepeatedChars { get { if (!Loaded) GetMembers(); return m_MaximumRepeatedChars; } }
		/// <summary>
		/// Returns history value for PasswordCaseSensitive.
		/// </summary>
		public bool PasswordCaseSensitive { get { if (!Loaded) GetMembers(); return m_PasswordCaseSensitive; } }
		/// <summary>
		/// Returns history value for UseLowerChar.
		/// </summary>
		public bool UseLowerChar { get { if (!Loaded) GetMembers(); return m_UseLowerChar; } }
		/// <summary>
		/// Returns history value for UserUpperChar.
		/// </summary>
		public bool UserUpperChar { get { if (!Loaded) GetMembers(); return m_UserUpperChar; } }
		/// <summary>
		/// Returns history value for UseNumberChar.
		/// </summary>
		public bool UseNumberChar { get { if (!Loaded) GetMembers(); return m_UseNumberChar; } }
		/// <summary>
		/// Returns history value for UseSpecialChar.
		/// </summary>
		public bool UseSpecialChar { get { if (!Loaded) GetMembers(); return m_UseSpecialChar; } }
		/// <summary>
		/// Returns history value for AllowNameAsPassword.
		/// </summary>
		public bool AllowNameAsPassword { get { if (!Loaded) GetMembers(); return m_AllowNameAsPassword; } }
		/// <summary>
		/// Returns history value for DisablePasswordPolicy.
		/// </summary>
		public bool DisablePasswordPolicy { get { if (!Loaded) GetMembers(); return m_DisablePasswordPolicy; } }

		#endregion
	}
}
