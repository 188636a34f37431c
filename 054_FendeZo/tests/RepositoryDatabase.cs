using System;
using System.IO;
using MySqlConnector;
using NUnit.Framework;

namespace FendeZo.Tests
{
	/// <summary>
	/// Creates the test repository agora_fendezo_test on the local MariaDB (127.0.0.1:3306,
	/// account agora/agora) from the repository schema shipped with the object tree (080), with
	/// one manual user of the SSO store, "alice" / "secret".
	/// </summary>
	[SetUpFixture]
	public class RepositoryDatabase
	{
		internal const string Name = "agora_fendezo_test";
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
		internal const string User = "alice";
		internal const string Password = "secret";
		internal static readonly string UserID = Guid.NewGuid().ToString().ToUpper();

		internal static string ConnectionString
		{
			get { return Server + "Database=" + Name + ";"; }
		}

		[OneTimeSetUp]
		public void CreateDatabase()
		{
			using (MySqlConnection c = new MySqlConnection(Server))
			{
				c.Open();
				new MySqlCommand("DROP DATABASE IF EXISTS " + Name + "; CREATE DATABASE " + Name, c).ExecuteNonQuery();
			}
			string schema = File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql"));
			Execute(schema);
			Execute("INSERT INTO SsoManualUser (ID, Name, Password, PasswordDate, ForcePasswordChange, PasswordLifetimeCheckDisabled, AccountDisabled, BadLoginCount)"
				+ " VALUES (@p0, @p1, @p2, NOW(), 0, 1, 0, 0)", UserID, User, Password);
		}

		internal static void Execute(string sql, params object[] values)
		{
			using (MySqlConnection c = new MySqlConnection(ConnectionString))
			{
				c.Open();
				MySqlCommand cmd = new MySqlCommand(sql, c);
				for (int i = 0; i < values.Length; i++)
					cmd.Parameters.AddWithValue("@p" + i, values[i]);
				cmd.ExecuteNonQuery();
			}
		}

		/// <summary>A COM tree signed on as alice.</summary>
		internal static Root SignOn()
		{
			Root root = new Root();
			Assert.That(root.LoginBasicDirect(ConnectionString, AlnoLix_ComTree60.EDatabaseProviderType.SqlServer2000, User, Password), Is.True);
			return root;
		}
	}
}
