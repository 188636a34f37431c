using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Dorveren.BI.Repository.Sso
{
	/// <summary>
	/// The sign-on providers the repository knows by type ID, and the folders their drivers are
	/// kept in under "Provider".
	/// </summary>
	public static class SsoDefinition
	{
		public enum Provider
		{
			Manual,
			Windows,
			Ldap,
			Configured
		}

		public static readonly Guid WindowsProviderType = new Guid("6E0B5F3C-2A1D-4E8B-9C47-1F2D3A4B5C01");
		public static readonly Guid LdapProviderType = new Guid("6E0B5F3C-2A1D-4E8B-9C47-1F2D3A4B5C02");

		/// <summary>
		/// The built-in provider has the empty ID; any ID not built in is a configured provider.
		/// </summary>
		public static Provider GetProvider(Guid providerType)
		{
			if (providerType == Guid.Empty) return Provider.Manual;
			if (providerType == WindowsProviderType) return Provider.Windows;
			if (providerType == LdapProviderType) return Provider.Ldap;
			return Provider.Configured;
		}

		public static string GetProviderName(Provider provider)
		{
			switch (provider)
			{
				case Provider.Manual: return "Repository";
				case Provider.Windows: return "Windows";
				case Provider.Ldap: return "LDAP";
				default: return string.Empty;
			}
		}

		/// <summary>
		/// The driver folder of a provider type name: the name itself, without characters a folder
		/// name can't hold.
		/// </summary>
		public static string GetProviderFolder(string providerType)
		{
			return new string(providerType.Where(c => Path.GetInvalidFileNameChars().All(i => i != c)).ToArray());
		}

		/// <summary>
		/// The driver folders found under path\Provider.
		/// </summary>
		public static IEnumerable<string> GetDriverTypes(string path)
		{
			string providerPath = Path.Combine(path, ProviderVersions.ProviderFolder);
			if (!Directory.Exists(providerPath))
				return Enumerable.Empty<string>();
			return Directory.GetDirectories(providerPath).Select(Path.GetFileName).OrderBy(name => name).ToList();
		}
	}
}
