/*
 * Exercises sign-in against the MySQL test repository that TreeDatabase recreates before the tests
 * run. Each test seeds rows with raw SQL through Execute and then checks what Root reports.
 * Execute opens a new connection per call, so the rows are committed before Root reads them on its
 * own connections. The last test works on a separate scratch database on the same server and
 * leaves the shared repository as it is.
 */
using System;
using System.Linq;
using AlnoLix.Tools;
using ProviderType = AlnoLix.Tools.Configuration.DatabaseProviderType;
using Dorveren.BI.Repository.Sso;
using MySqlConnector;
using NUnit.Framework;
using Torvodex.Common.Tools.Authentication;

namespace AlnoLix.Tree.Tests
{
	[TestFixture]
	public class SignInProviderTests
	{
		private const string Scratch = "agora_alnolixtree_test_scratch";

		private static void Execute(string connectionString, string sql)
		{
			using (MySqlConnection c = new MySqlConnection(connectionString))
			{
				c.Open();
				new MySqlCommand(sql, c).ExecuteNonQuery();
			}
		}

		[Test]
		public void TheLoginProvidersAreTheBuiltInOneAndTheRegisteredOnes()
		{
			// Two providers are seeded: an LDAP one with StampStatus 0 and a Windows one with
			// StampStatus 4. The expected list below keeps only the LDAP row, placed after the
			// built-in provider with the empty GUID.
			Execute(TreeDatabase.ConnectionString,
				"INSERT INTO SsoProvider (ID, SSOType, Path, StampStatus) VALUES ('" + Guid.NewGuid() + "', '" + SsoDefinition.LdapProviderType + "', 'ldap', 0), ('"
				+ Guid.NewGuid() + "', '" + SsoDefinition.WindowsProviderType + "', 'gone', 4)");

			COSLoginControlProviders providers = Root.GetCOSLoginControlProviders(TreeDatabase.ConnectionString, ProviderType.MySql);

			Assert.That(providers.Select(p => p.ProviderType), Is.EqualTo(new[] { Guid.Empty, SsoDefinition.LdapProviderType }));
			Assert.That(providers[0].NeedsPassword, Is.True);
			Assert.That(providers[1].Name, Is.EqualTo("LDAP"));
		}

		[Test]
		public void ASessionLogsOnWithAnUnexpiredTicketAndMayEditThePasswordOnlyThroughAnSsoRole()
		{
			string user = Guid.NewGuid().ToString().ToUpper();
			string role = Guid.NewGuid().ToString().ToUpper();
			Execute(TreeDatabase.ConnectionString, "INSERT INTO SsoManualUser (ID, Name) VALUES ('" + user + "', 'ticketuser');"
				+ " INSERT INTO SsoTicket (Ticket, UserName, Expires) VALUES ('valid', 'ticketuser', NOW() + INTERVAL 1 HOUR), ('expired', 'ticketuser', NOW() - INTERVAL 1 HOUR)");

			Root root = new Root();
			// An expired ticket must fail and leave the session unconnected; the valid ticket then
			// logs on and becomes the session's Ticket.
			Assert.That(root.Login(TreeDatabase.ConnectionString, "expired", "en"), Is.False);
			Assert.That(root.Connected, Is.False);
			Assert.That(root.Login(TreeDatabase.ConnectionString, "valid", "en"), Is.True);
			Assert.That(root.Ticket, Is.EqualTo("valid"));
			Assert.That(root.SsoManagement.HasEditPasswordRight(), Is.False);

			// Linking the user to a new role that carries this permission ID must turn the right
			// on for the session that is already logged on, without a new login.
			Execute(TreeDatabase.ConnectionString, "INSERT INTO SsoRoleAuthenticationObj (ID, IDCombAuthObj, IDRole) VALUES ('" + Guid.NewGuid() + "', '" + user + "', '" + role + "');"
				+ " INSERT INTO SsoRolePermission (ID, IDPerm, IDRole) VALUES ('" + Guid.NewGuid() + "', 'C02E701D-4A93-422A-B81E-8BB6A1250B50', '" + role + "')");
			Assert.That(root.SsoManagement.HasEditPasswordRight(), Is.True);
			root.Close();
		}

		[Test]
		public void ADatabaseWithoutOrWithAnOldRepositoryIsRefused()
		{
			// Strips the database part so that the server-level string can create and drop the
			// scratch database; this relies on ConnectionString ending in exactly
			// "Database=<name>;".
			string server = TreeDatabase.ConnectionString.Replace("Database=" + TreeDatabase.Name + ";", string.Empty);
			string scratch = server + "Database=" + Scratch + ";";
			Execute(server, "DROP DATABASE IF EXISTS " + Scratch + "; CREATE DATABASE " + Scratch);

			Assert.Throws<DWCoreMissingRepositoryException>(() => Root.GetCOSLoginControlProviders(scratch, ProviderType.MySql));
			// With a CosInfo table present, the expected refusal moves from a missing repository
			// to an unsupported database version.
			Execute(scratch, "CREATE TABLE CosInfo (ID CHAR(36) NOT NULL PRIMARY KEY)");
			Assert.Throws<DWCoreNotSupportedDatabaseVersionException>(() => Root.GetCOSLoginControlProviders(scratch, ProviderType.MySql));

			Execute(server, "DROP DATABASE " + Scratch);
		}
	}
}
