/*
 * Signs on against a real local MariaDB. The one-time setup points the machine data path at a new
 * temp folder, recreates the test database from AlnoLixTree.sql, inserts users alice and bob, and
 * registers a randomly named repository in the machine configuration. The first test saves and
 * reloads alice's credentials, signs on through LoginControl, opens a Root session with the
 * resulting ticket, then expects a wrong password to raise SecurityException. The second signs bob
 * on while a timer closes modal dialogs, checking that one password-lifetime warning appears. The
 * one-time teardown deletes the saved credentials.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Security;
using AlnoLix.Tools.Configuration;
using MySqlConnector;
using NUnit.Framework;

namespace TelteVo.Tests
{
	/// <summary>
	/// The COM host's sign-on: saved credentials are loaded into the login control, which signs on
	/// at a repository registered on this machine (database agora_teltevo_test on the local
	/// MariaDB) through the sign-in service; the repository opens a session with the ticket.
	/// </summary>
	[TestFixture]
	public class LoginControlTests
	{
		private const string Database = "agora_teltevo_test";
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
		private const string ConnectionString = Server + "Database=" + Database + ";";
		/// <summary>
		/// Eight hex characters of a new GUID give each run its own repository and application
		/// names, so credentials saved by earlier runs don't interfere.
		/// </summary>
		private readonly string m_Repository = "TelteVo" + Guid.NewGuid().ToString("N").Substring(0, 8);
		private readonly string m_Application = "TelteVoTest" + Guid.NewGuid().ToString("N").Substring(0, 8);

		[OneTimeSetUp]
		public void CreateRepository()
		{
			string machine = Path.Combine(Path.GetTempPath(), "teltevo_test_" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(machine);
			// Set before the configuration singleton is first used below.
			Environment.SetEnvironmentVariable("TORVODEX_MACHINE_DATA_PATH", machine);

			using (MySqlConnection c = new MySqlConnection(Server))
			{
				c.Open();
				// This connection names no database because the database is dropped and recreated
				// in this one batch.
				new MySqlCommand("DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database, c).ExecuteNonQuery();
			}
			using (MySqlConnection c = new MySqlConnection(ConnectionString))
			{
				c.Open();
				new MySqlCommand(File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql")), c).ExecuteNonQuery();
				MySqlCommand user = new MySqlCommand("INSERT INTO SsoManualUser (ID, Name, Password, AccountDisabled) VALUES (@id, 'alice', 'secret', 0)", c);
				// IDs are upper-case GUID strings.
				user.Parameters.AddWithValue("@id", Guid.NewGuid().ToString().ToUpper());
				user.ExecuteNonQuery();
				// bob's password, set 27 days ago, lives 30 days.
				AlnoLix.Tools.SSO.UserSecurity security = new AlnoLix.Tools.SSO.UserSecurity { MaximumPasswordLifeTime = 30 };
				user = new MySqlCommand("INSERT INTO SsoManualUser (ID, Name, Password, AccountDisabled, PasswordDate, UserSecurity) VALUES (@id, 'bob', 'secret', 0, @date, @security)", c);
				user.Parameters.AddWithValue("@id", Guid.NewGuid().ToString().ToUpper());
				// The password is just over 27 days old; with MaximumPasswordLifeTime 30, the
				// second test expects a PasswordLifeTime of 3.
				user.Parameters.AddWithValue("@date", DateTime.Now.AddDays(-27).AddHours(-1));
				user.Parameters.AddWithValue("@security", security.Serialize());
				user.ExecuteNonQuery();
			}

			IRepositoryConfiguration configuration = DWCoreConfiguration.Singleton.MachineConfiguration;
			IRepositoryRegistration registration = ConfigurationFactory.CreateRegistration(m_Repository, ConfigurationFactory.CreateDatabase("primary", DatabaseProviderType.MySql));
			registration.Database.ConnectionString = ConnectionString;
			configuration.Registrations.Add(registration);
			configuration.Save();
			// Refresh follows Save so that the singleton sees the registration just written.
			DWCoreConfiguration.Singleton.Refresh();
		}

		[OneTimeTearDown]
		public void ForgetCredentials()
		{
			// Only the saved credentials are removed; the database and registration stay.
			AuthenticationCredentials.DeleteValue(m_Application, m_Repository);
		}

		[Test]
		public void SavedCredentialsSignOnAndAWrongPasswordIsRefused()
		{
			AuthenticationCredentials saved = new AuthenticationCredentials();
			saved.Initialize(m_Application, m_Repository);
			saved.UserName = "alice";
			saved.Password = "secret";
			saved.SavePassword = true;
			// A second, fresh instance then has to find these values through Load, proving they
			// were persisted.
			Assert.That(saved.Save(), Is.True);

			AuthenticationCredentials credentials = new AuthenticationCredentials();
			credentials.Initialize(m_Application, m_Repository);
			Assert.That(credentials.Load(), Is.True);
			Assert.That(AuthenticationCredentials.GetLatestSavedRepositoryName(m_Application), Is.EqualTo(m_Repository));

			using (LoginControl login = new LoginControl())
			{
				login.LoadValues(credentials);
				login.Initialize(m_Repository, "en");
				Assert.That(login.UserName, Is.EqualTo("alice"));
				Assert.That(login.IsUserNameRequired, Is.True);

				string ticket = login.CreateTicket();
				Assert.That(AlnoLix.Tools.SSO.TicketFormatter.Deserialize(ticket).Name, Is.EqualTo("alice"));
				AlnoLix.Tree.Root root = new AlnoLix.Tree.Root();
				// The ticket from the control opens a session on the same database; the session is
				// closed before the password is changed.
				Assert.That(root.Login(ConnectionString, ticket, "en"), Is.True);
				root.Close();

				login.Password = "wrong";
				// The same control, now with a wrong password, refuses to issue a ticket.
				Assert.Throws<SecurityException>(() => login.CreateTicket());
			}
		}
	
		[Test]
		public void APasswordAboutToExpireIsWarnedOfAfterTheSignOn()
		{
			List<string> shown = new List<string>();
			using (LoginControl login = new LoginControl())
			using (Timer dismiss = new Timer { Interval = 300 })
			{
				// The message box after sign-on is modal and would block CreateTicket; this
				// Windows Forms timer still ticks inside the modal loop, records each modal form's
				// title and closes it. ToList copies OpenForms first, because closing a form
				// changes that collection.
				dismiss.Tick += (s, e) =>
				{
					foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
					{
						shown.Add(f.Text);
						f.Close();
					}
				};
				dismiss.Start();
				login.InitializeApplicationContext(null);
				AuthenticationCredentials credentials = new AuthenticationCredentials();
				credentials.Initialize(m_Application, m_Repository);
				login.LoadValues(credentials);
				login.Initialize(m_Repository, "en");
				login.UserName = "bob";
				login.Password = "secret";

				string ticket = login.CreateTicket();
				Assert.That(AlnoLix.Tools.SSO.TicketFormatter.Deserialize(ticket).PasswordLifeTime, Is.EqualTo(3));
				// Exactly one modal dialog, titled with the password-lifetime string, must have
				// been shown.
				Assert.That(shown, Is.EqualTo(new[] { AlnoLix.Resource.Strings_Controls.Title_PasswordLifeTime }));
			}
		}
	}
}
