using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Configuration;
using Dorveren.BI.Repository.Sso;

namespace AlnoLix.ServerAPI.Data
{
	/// <summary>
	/// The SSO store of the repository: its manual users and groups, SSO roles and SSO
	/// permissions live in the repository database itself (tables SsoManualUser, SsoManualGroup,
	/// SsoManualUserManualGroup, SsoRoleAuthenticationObj, SsoRolePermission). Passwords, CAS
	/// tickets and the provider assemblies belong to the sign-in service, which is not part of
	/// this tree: those calls are refused here.
	/// </summary>
	public partial class DWDataProvider : IDWCoreAdmin, IDWCoreAdministration, IDWCoreSSO, ISsoProviderManager
	{
		private const string AUTHORIZATION_TYPE_MANUALUSER = "CBDF3849-24F6-4162-A1CF-40820E174BFA";
		private const string AUTHORIZATION_TYPE_MANUALGROUP = "57E2F1AA-9E96-46B4-9E11-C437711F1A98";

		#region IDWCoreAdmin
		/// <summary>The SSO store is kept in the repository database.</summary>
		public DatabaseProviderType SSODatabaseType()
		{
			return DatabaseProviderType.MySql;
		}

		public string SSOConnectionString()
		{
			return m_ConnectionString;
		}
		#endregion

		#region IDWCoreAdministration
		/// <summary>
		/// Gives every manual user and manual group of the SSO store an authorization object (same
		/// id, identity "MU:name" or "MG:name") where it has none yet.
		/// </summary>
		public void TransferAuthenticationObjectsToAuthorizationObjects()
		{
			Transfer("SsoManualUser", AUTHORIZATION_TYPE_MANUALUSER, "MU:");
			Transfer("SsoManualGroup", AUTHORIZATION_TYPE_MANUALGROUP, "MG:");
		}

		private void Transfer(string table, string idType, string prefix)
		{
			Execute("INSERT INTO AuthorizationObject (ID, IDAuthorizationObjectType, Name, Description, `Identity`, Active, AddedByLogon, StampStatus, StampVersion, StampActor)"
				+ " SELECT s.ID, @p0, s.Name, s.Description, CONCAT(@p1, s.Name), 1, 0, @p2, 0, @p3 FROM `" + table + "` s"
				+ " WHERE (s.StampStatus & " + (int)EObjectStatus.Deleted + ") = 0 AND NOT EXISTS (SELECT 1 FROM AuthorizationObject a WHERE a.ID=s.ID)",
				new object[] { idType, prefix, (int)EObjectStatus.Confirmed, m_Actor });
		}
		#endregion

		#region IDWCoreSSO
		public bool HasSsoPermission(SsoPermissionType permission)
		{
			object[] attributes = typeof(SsoPermissionType).GetField(permission.ToString())
				.GetCustomAttributes(typeof(AlnoLix.Tree.EnumMetaIdentificationAttribute), false);
			return HasSsoPermission(((AlnoLix.Tree.EnumMetaIdentificationAttribute)attributes[0]).ID.ToUpper());
		}

		/// <summary>
		/// Whether the session's user holds an SSO permission through an SSO role given to him or
		/// to one of his manual groups.
		/// </summary>
		public bool HasSsoPermission(string idPermission)
		{
			DataTable dt = Fill("SELECT rp.ID FROM SsoRolePermission rp JOIN SsoRoleAuthenticationObj ra ON ra.IDRole=rp.IDRole"
				+ " JOIN SsoManualUser u ON (ra.IDCombAuthObj=u.ID OR ra.IDSsoManualGroup IN (SELECT g.IDManualGroup FROM SsoManualUserManualGroup g WHERE g.IDManualUser=u.ID))"
				+ " WHERE rp.IDPerm=@p0 AND u.Name=@p1", new object[] { idPermission, m_Actor });
			return dt.Rows.Count > 0;
		}
		#endregion

		#region sign-in service
		/// <summary>Passwords are kept by the sign-in service (not part of this tree): refused.</summary>
		public bool ChangePassword(string oldPassword, string newPassword)
		{
			return false;
		}

		/// <summary>CAS proxy tickets come from the CAS server (not part of this tree): none.</summary>
		public string CasProxyTicket(string service)
		{
			return string.Empty;
		}

		/// <summary>The database interface versions that SSO provider builds serve.</summary>
		public IEnumerable<ISsoProviderVersion> Versions
		{
			get { return ProviderVersions.Singleton; }
		}

		/// <summary>
		/// The provider assemblies report themselves in the sign-in service, which is not part of
		/// this tree: no provider is registered.
		/// </summary>
		public ISsoProviderInformations Providers
		{
			get { return new SsoProviderInformationList(); }
		}

		public ISsoProviderInformation RegisterSsoProvider(Dictionary<ISsoProviderVersion, string> pathPerVersion)
		{
			return null;
		}

		public ISsoProviderInformation RegisterSsoProvider(string path, string driverName)
		{
			return null;
		}

		public void UpdateSsoProvider(ISsoProviderInformation provider, string path)
		{
		}

		public void UnregisterSsoProvider(ISsoProviderInformation provider)
		{
		}

		private sealed class SsoProviderInformationList : ISsoProviderInformations
		{
			private readonly List<ISsoProviderInformation> m_List = new List<ISsoProviderInformation>();

			public int Count
			{
				get { return m_List.Count; }
			}

			public ISsoProviderInformation this[int index]
			{
				get { return m_List[index]; }
			}

			public IEnumerator GetEnumerator()
			{
				return m_List.GetEnumerator();
			}
		}
		#endregion
	}
}
