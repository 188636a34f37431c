// Missing from the tree: the sign-in credentials a program keeps per repository in the registry
// (the administration snap-in, 074, and the TelteVo login control, 050, use them).
using System;
using System.Security.Cryptography;
using System.Text;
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
		/// <summary>The value of a program's key that names the repository saved last.</summary>
		private const string LatestRepository = "LatestRepository";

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
		public string ProjectName { get; set; }
		public Guid ProjectGuid { get; set; }
		public string ReportCatalogName { get; set; }
		public Guid ReportCatalogGuid { get; set; }

		private static string ApplicationKey(string applicationName)
		{
			return KeyRoot + applicationName;
		}

		private string KeyName
		{
			get { return ApplicationKey(ApplicationName) + @"\" + RepositoryName; }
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
				ProjectName = (string)key.GetValue("ProjectName", string.Empty);
				ProjectGuid = new Guid((string)key.GetValue("ProjectGuid", Guid.Empty.ToString()));
				ReportCatalogName = (string)key.GetValue("ReportCatalogName", string.Empty);
				ReportCatalogGuid = new Guid((string)key.GetValue("ReportCatalogGuid", Guid.Empty.ToString()));
				string password = (string)key.GetValue("Password", string.Empty);
				Password = password.Length == 0 ? string.Empty
					: Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(password), null, DataProtectionScope.CurrentUser));
				return true;
			}
		}

		/// <summary>Writes the credentials, the password only when SavePassword is set, and notes the repository as the program's latest.</summary>
		public bool Save()
		{
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(KeyName))
			{
				key.SetValue("SsoProviderType", SsoProviderType.ToString());
				key.SetValue("Authentication", (int)Authentication);
				key.SetValue("UserName", UserName ?? string.Empty);
				key.SetValue("SavePassword", SavePassword ? 1 : 0);
				key.SetValue("AutomaticLogin", AutomaticLogin ? 1 : 0);
				key.SetValue("ProjectName", ProjectName ?? string.Empty);
				key.SetValue("ProjectGuid", ProjectGuid.ToString());
				key.SetValue("ReportCatalogName", ReportCatalogName ?? string.Empty);
				key.SetValue("ReportCatalogGuid", ReportCatalogGuid.ToString());
				key.SetValue("Password", SavePassword && !string.IsNullOrEmpty(Password)
					? Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(Password), null, DataProtectionScope.CurrentUser))
					: string.Empty);
			}
			using (RegistryKey application = Registry.CurrentUser.CreateSubKey(ApplicationKey(ApplicationName)))
				application.SetValue(LatestRepository, RepositoryName ?? string.Empty);
			return true;
		}

		/// <summary>Removes the saved credentials of the program at the repository.</summary>
		public static void DeleteValue(string applicationName, string repositoryName)
		{
			using (RegistryKey application = Registry.CurrentUser.OpenSubKey(ApplicationKey(applicationName), true))
			{
				if (application == null) return;
				application.DeleteSubKeyTree(repositoryName, false);
				if (string.Equals((string)application.GetValue(LatestRepository), repositoryName, StringComparison.OrdinalIgnoreCase))
					application.DeleteValue(LatestRepository);
			}
		}

		/// <summary>The repository the program saved credentials for last; empty when none.</summary>
		public static string GetLatestSavedRepositoryName(string applicationName)
		{
			using (RegistryKey application = Registry.CurrentUser.OpenSubKey(ApplicationKey(applicationName)))
				return application == null ? string.Empty : (string)application.GetValue(LatestRepository, string.Empty);
		}
	}
}
