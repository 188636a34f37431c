// Missing from the tree: Torvodex.Common.Tools.Authentication of the product's common library
// (073 holds only its login-control providers): the sign-in credentials a program keeps per
// repository in the registry. They read the repository registrations of AlnoLix.Tools (079), which
// 073 does not reference, so they stand here.
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Text;
using AlnoLix.Tools.Configuration;
using Microsoft.Win32;

namespace Torvodex.Common.Tools.Authentication
{
	public enum AuthenticationGroupType
	{
		BasicAuthentication,
		CustomAuthentication
	}

	/// <summary>The last sign-in of one program at one repository, kept under HKCU.</summary>
	public class AuthenticationCredentials
	{
		private const string KeyRoot = @"Software\TORVODEX AG\DecisionWare Common Object Store\Credentials\";

		public AuthenticationCredentials(string applicationName, string repositoryName)
		{
			ApplicationName = applicationName;
			RepositoryName = repositoryName;
		}

		public string ApplicationName { get; private set; }
		public string RepositoryName { get; private set; }
		public Guid SsoProviderType { get; set; }
		public AuthenticationGroupType Authentication { get; set; }
		public string UserName { get; set; }
		public string Password { get; set; }
		public bool SavePassword { get; set; }
		public bool AutomaticLogin { get; set; }

		private string KeyName
		{
			get { return KeyRoot + ApplicationName + @"\" + RepositoryName; }
		}

		public bool IsSaved
		{
			get
			{
				using (RegistryKey key = Registry.CurrentUser.OpenSubKey(KeyName))
					return key != null;
			}
		}

		/// <summary>Reads the saved credentials; false when none are saved.</summary>
		public bool Load()
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(KeyName))
			{
				if (key == null) return false;
				SsoProviderType = new Guid((string)key.GetValue("SsoProviderType", Guid.Empty.ToString()));
				Authentication = (AuthenticationGroupType)(int)key.GetValue("Authentication", 0);
				UserName = (string)key.GetValue("UserName", string.Empty);
				SavePassword = (int)key.GetValue("SavePassword", 0) != 0;
				AutomaticLogin = (int)key.GetValue("AutomaticLogin", 0) != 0;
				string password = (string)key.GetValue("Password", string.Empty);
				Password = password.Length == 0 ? string.Empty
					: Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(password), null, DataProtectionScope.CurrentUser));
				return true;
			}
		}

		/// <summary>Writes the credentials; the password only when SavePassword is set.</summary>
		public void Save()
		{
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(KeyName))
			{
				key.SetValue("SsoProviderType", SsoProviderType.ToString());
				key.SetValue("Authentication", (int)Authentication);
				key.SetValue("UserName", UserName ?? string.Empty);
				key.SetValue("SavePassword", SavePassword ? 1 : 0);
				key.SetValue("AutomaticLogin", AutomaticLogin ? 1 : 0);
				key.SetValue("Password", SavePassword && !string.IsNullOrEmpty(Password)
					? Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(Password), null, DataProtectionScope.CurrentUser))
					: string.Empty);
			}
		}
	}

	/// <summary>Finds the saved credentials of a repository registration.</summary>
	public class AuthenticationRegistryManager
	{
		private readonly string m_ApplicationName;

		public AuthenticationRegistryManager() : this("AdminSnapIn") { }

		public AuthenticationRegistryManager(string applicationName)
		{
			m_ApplicationName = applicationName;
		}

		/// <summary>The saved credentials of the registration, or empty ones.</summary>
		public AuthenticationCredentials GetAuthenticationCredentials(IRepositoryRegistration registration)
		{
			AuthenticationCredentials credentials = new AuthenticationCredentials(m_ApplicationName, registration.UniqueName);
			if (!credentials.Load())
			{
				credentials.UserName = string.Empty;
				credentials.Password = string.Empty;
			}
			return credentials;
		}
	}
}
