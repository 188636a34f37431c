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
			Execute(TreeDatabase.ConnectionString,
				"INSERT INTO SsoProvider (ID, SSOType, Path, StampStatus) VALUES ('" + Guid.NewGuid() + "', '" + SsoDefinition.LdapProviderType + "', 'ldap', 0), ('"
				+ Guid.NewGuid() + "', '" + SsoDefinition.WindowsProviderType + "', 'gone', 4)");

			COSLoginControlProviders providers = Root.GetCOSLoginControlProviders(TreeDatabase.ConnectionString, ProviderType.MySql);

			Assert.That(providers.Select(p => p.ProviderType), Is.EqualTo(new[] { Guid.Empty, SsoDefinition.LdapProviderType }));
			Assert.That(providers[0].NeedsPassword, Is.True);
			Assert.That(providers[1].Name, Is.EqualTo("LDAP"));
		}

		[Test]
		public void ADatabaseWithoutOrWithAnOldRepositoryIsRefused()
		{
			string server = TreeDatabase.ConnectionString.Replace("Database=" + TreeDatabase.Name + ";", string.Empty);
			string scratch = server + "Database=" + Scratch + ";";
			Execute(server, "DROP DATABASE IF EXISTS " + Scratch + "; CREATE DATABASE " + Scratch);

			Assert.Throws<DWCoreMissingRepositoryException>(() => Root.GetCOSLoginControlProviders(scratch, ProviderType.MySql));
			Execute(scratch, "CREATE TABLE CosInfo (ID CHAR(36) NOT NULL PRIMARY KEY)");
			Assert.Throws<DWCoreNotSupportedDatabaseVersionException>(() => Root.GetCOSLoginControlProviders(scratch, ProviderType.MySql));

			Execute(server, "DROP DATABASE " + Scratch);
		}
	}
}
