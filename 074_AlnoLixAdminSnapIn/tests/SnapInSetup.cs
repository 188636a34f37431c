/*
 * One-time NUnit setup for the tests in this namespace. Before their fixtures run, it points the
 * machine data path variable at a new temporary folder, recreates the test database, runs the
 * schema script that ships beside the tests, and inserts one manual user. The other fixtures use
 * its constants for the connection and the login, along with its Find and DismissDialogs helpers.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MySqlConnector;
using NUnit.Framework;

namespace AlnoLix.Admin.SnapIn.Tests
{
	/// <summary>
	/// Creates the test repository agora_adminsnapin_test on the local MariaDB (127.0.0.1:3306,
	/// account agora/agora) with one manual user, and points the machine configuration of the
	/// repository registrations at a fresh folder.
	/// </summary>
	[SetUpFixture]
	public class SnapInSetup
	{
		internal const string Name = "agora_adminsnapin_test";
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
		internal const string UserName = "admin";
		internal const string Password = "secret";

		internal static string ConnectionString
		{
			// The server part plus the test database, so tests connect straight into the database
			// this setup creates.
			get { return Server + "Database=" + Name + ";"; }
		}

		[OneTimeSetUp]
		public void Create()
		{
			string machine = Path.Combine(Path.GetTempPath(), "adminsnapin_test_" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(machine);
			// SetEnvironmentVariable without a target changes only this process, so each run gets
			// its own empty registration folder.
			Environment.SetEnvironmentVariable("TORVODEX_MACHINE_DATA_PATH", machine);

			using (MySqlConnection c = new MySqlConnection(Server))
			{
				c.Open();
				// Dropping the database first lets the setup run again when an earlier run left
				// the database behind.
				new MySqlCommand("DROP DATABASE IF EXISTS " + Name + "; CREATE DATABASE " + Name, c).ExecuteNonQuery();
			}
			// The script has to be in the test output folder. If it is not there, ReadAllText
			// throws and the whole setup fails.
			string schema = File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql"));
			using (MySqlConnection c = new MySqlConnection(ConnectionString))
			{
				c.Open();
				new MySqlCommand(schema, c).ExecuteNonQuery();
				MySqlCommand user = new MySqlCommand("INSERT INTO SsoManualUser (ID, Name, Password, AccountDisabled) VALUES (@id, @name, @pw, 0)", c);
				user.Parameters.AddWithValue("@id", Guid.NewGuid().ToString());
				user.Parameters.AddWithValue("@name", UserName);
				user.Parameters.AddWithValue("@pw", Password);
				user.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Depth-first search: each child is tested before its own children, and the first match in
		/// control order is returned. A null name matches any control of type T, and the result is
		/// null when nothing matches.
		/// </summary>
		internal static T Find<T>(Control root, string name = null) where T : Control
		{
			foreach (Control c in root.Controls)
			{
				T hit = c as T;
				if (hit != null && (name == null || c.Name == name)) return hit;
				hit = Find<T>(c, name);
				if (hit != null) return hit;
			}
			return null;
		}

		/// <summary>Closes the message box the next step opens, as a user dismissing it would.</summary>
		internal static Timer DismissDialogs(Form owner)
		{
			// Every 300 ms it closes each open modal form other than owner. Callers stop and
			// dispose it once the step is done, or it would go on closing dialogs. ToList copies
			// the list first, because closing a form changes OpenForms while it is being
			// enumerated.
			Timer timer = new Timer { Interval = 300 };
			timer.Tick += (s, e) =>
			{
				foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
					if (f != owner && f.Modal)
						f.Close();
			};
			timer.Start();
			return timer;
		}
	}
}
