using System;
using System.Security.Principal;

namespace AlnoLix.Tools.Windows
{
	/// <summary>
	/// Security identifiers (SID) of Windows accounts.
	/// </summary>
	public static class WindowsAccount
	{
		/// <summary>
		/// The SID string of a Windows user account ("DOMAIN\name" or "name"), or null when the
		/// account is not known. Username and password are credentials for the domain controller;
		/// the lookup here runs with those of the process.
		/// </summary>
		public static string GetUserAccountSid(string accountName, string userName, string password)
		{
			return GetAccountSid(accountName);
		}

		/// <summary>The SID string of a Windows group account, or null when the group is not known.</summary>
		public static string GetGroupAccountSid(string accountName, string userName, string password)
		{
			return GetAccountSid(accountName);
		}

		private static string GetAccountSid(string accountName)
		{
			if (string.IsNullOrEmpty(accountName))
				return null;
			try
			{
				return ((SecurityIdentifier)new NTAccount(accountName).Translate(typeof(SecurityIdentifier))).Value;
			}
			catch (Exception)
			{
				return null;
			}
		}
	}
}
