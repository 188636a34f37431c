using System;
using System.Collections.Generic;
using AlnoLix.Tools.Configuration;
using Dorveren.BI.Repository.Sso;

namespace AlnoLix.ServerAPI.Database
{
	/// <summary>Where the SSO store of a repository lives (its users, groups, roles and SSO permissions).</summary>
	public interface IDWCoreAdmin
	{
		DatabaseProviderType SSODatabaseType();
		string SSOConnectionString();
	}

	/// <summary>Administration of the repository's authorization objects.</summary>
	public interface IDWCoreAdministration
	{
		void TransferAuthenticationObjectsToAuthorizationObjects();
	}

	/// <summary>The SSO permissions that the tree asks for by name.</summary>
	public enum SsoPermissionType
	{
		/// <summary>'Administrate SSO' (the id of FendeZo.ESsoPermission.AdministerSSO).</summary>
		[AlnoLix.Tree.EnumMetaIdentification("62ABC862-6B5C-4174-8EDE-2CE541A2402E")]
		Administrate,
		/// <summary>'Edit password' (the id of FendeZo.ESsoPermission.EditPassword).</summary>
		[AlnoLix.Tree.EnumMetaIdentification("C02E701D-4A93-422A-B81E-8BB6A1250B50")]
		EditPassword
	}

	/// <summary>SSO permissions of the session's user.</summary>
	public interface IDWCoreSSO
	{
		bool HasSsoPermission(SsoPermissionType permission);
		bool HasSsoPermission(string idPermission);
	}

	/// <summary>Registration of the SSO provider assemblies of a repository.</summary>
	public interface ISsoProviderManager
	{
		IEnumerable<ISsoProviderVersion> Versions { get; }
		ISsoProviderInformations Providers { get; }
		ISsoProviderInformation RegisterSsoProvider(Dictionary<ISsoProviderVersion, string> pathPerVersion);
		ISsoProviderInformation RegisterSsoProvider(string path, string driverName);
		void UpdateSsoProvider(ISsoProviderInformation provider, string path);
		void UnregisterSsoProvider(ISsoProviderInformation provider);
	}

	/// <summary>Version of the CAS security protocol.</summary>
	public enum SecurityVersionEnum
	{
		v1_1,
		v1_2
	}

	/// <summary>The settings of the CAS sign-in server and its LDAP store, as the SSO store keeps them.</summary>
	public class CASSettings
	{
		public string CasProtocol { get; set; }
		public string CasServerName { get; set; }
		public string CasPort { get; set; }
		public string CasBrokerProtocol { get; set; }
		public string CasBrokerServerName { get; set; }
		public string CasBrokerPort { get; set; }
		public string LdapServerName { get; set; }
		public string LdapPort { get; set; }
		public string RootEntryDN { get; set; }
		public SecurityVersionEnum SecurityVersion { get; set; }
		public string SecurityTenantKey { get; set; }
		public string SecurityTenantLabel { get; set; }
	}
}
