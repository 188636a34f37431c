/*
 * Builds a separate MariaDB database for the node browser test, seeds a licence and the admin user
 * in the Administrators view, and points ReportDeskAccess at it once per fixture. The test adds a
 * small folder tree and calls ReportDeskBrowser.BrowseForItem. While that call is still waiting,
 * an Application.Idle handler finds the visible frmNodeBrowser, records its top-level nodes,
 * selects Archive and clicks OK. The test then checks both the listed names and the node ID that
 * BrowseForItem returns. The fixture runs in an STA apartment because the browser is a Windows
 * Forms form.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Browsing;
using MySqlConnector;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	/// <summary>
	/// The node browser on a Report Desk database of its own (agora_reportdesk_documents_test on the
	/// local MariaDB, from 023's schema): folders are listed from the database and the picked one
	/// comes back.
	/// </summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class ReportDeskBrowserTests
	{
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
		/// <summary>
		/// A database name of its own keeps this fixture from dropping agora_reportdesk_test, which
		/// the data tests use.
		/// </summary>
		private const string Database = "agora_reportdesk_documents_test";
		private ReportDeskUser _admin;

		private static void Execute(MySqlConnection conn, string sql, params MySqlParameter[] parameters)
		{
			using (MySqlCommand cmd = new MySqlCommand(sql, conn))
			{
				cmd.Parameters.AddRange(parameters);
				cmd.ExecuteNonQuery();
			}
		}

		[OneTimeSetUp]
		public void CreateDatabase()
		{
			using (MySqlConnection conn = new MySqlConnection(Server))
			{
				conn.Open();
				Execute(conn, "DROP DATABASE IF EXISTS " + Database);
				Execute(conn, "CREATE DATABASE " + Database);
				Execute(conn, "USE " + Database);
				string schema = File.ReadAllText(Path.Combine(Path.GetDirectoryName(typeof(ReportDeskBrowserTests).Assembly.Location), "Database", "ReportDesk.sql"));
				foreach (string statement in schema.Split(';'))
				{
					bool comment = true;
					// A piece is treated as a comment only if each of its lines is blank or starts
					// with "--", so a whitespace-only piece is skipped too.
					foreach (string line in statement.Split('\n'))
						if (line.Trim().Length > 0 && !line.Trim().StartsWith("--"))
							comment = false;
					if (!comment)
						Execute(conn, statement);
				}
				// a licence that has not expired, and the user admin in the administrators' view
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT1, DAT_TEXT2, DAT_TEXT3) VALUES ('AGSXM-9999-011-001', 'Test Licensee', @expiry, 'TEST-SERIAL')",
					new MySqlParameter("@expiry", DateTime.Today.AddYears(1).ToString("yyyy-MM-dd")));
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT2, DAT_TEXT3, DAT_TEXT4) VALUES ('AGUSR-DEF-admin', @pwd, '', '')",
					new MySqlParameter("@pwd", ReportDeskCommon.EncryptPWD("adminpw", ReportDeskQueries.SEED_PWD)));
				// The Administrators view at bit 1: the header row, a member row naming admin and
				// ending in ~~, and the -99 end row with DAT_LONG -1.
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES ('AGSECV-1-0001', 1, 'Administrators')");
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES ('AGSECV-1-0001-01', 0, 'U]admin~~')");
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG) VALUES ('AGSECV-1-0001-99', -1)");
			}
			ReportDeskAccess.ConnectionString = Server + "Database=" + Database + ";";
			ReportDeskAccess.Hint = ReportDeskDBHints.MYSQL;
			// _admin uses the same name and plain password whose coded form was stored above, and
			// AddFolder adds every node as this user.
			_admin = new ReportDeskUser("admin", "adminpw");
		}

		private ReportDeskNode AddFolder(int parentID, string title)
		{
			// ReportDeskFolder.CATEGORY makes the node a folder. Parent 0 puts Reports and Archive
			// at the top of the tree, while Monthly is placed under Reports.
			ReportDeskNode node = new ReportDeskNode(ReportDeskFolder.CATEGORY, parentID, 1, 0);
			node.Title = title;
			ReportDeskData.AddNode(node, _admin);
			return node;
		}

		[Test]
		public void BrowseForItem_ListsTheFoldersAndGivesThePickedOne()
		{
			// the console loads the handlers first; none are installed here
			string plugins = Path.Combine(Path.GetTempPath(), "rd-browser-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(plugins);
			// The handler registry is loaded from an empty temporary folder before browsing, so no
			// plug-in handlers are installed; the folder is deleted right after.
			ReportDeskDocuments.loadDocuments(plugins);
			Directory.Delete(plugins);
			ReportDeskNode reports = AddFolder(0, "Reports");
			ReportDeskNode archive = AddFolder(0, "Archive");
			AddFolder(reports.NodeID, "Monthly");
			string[] listed = null;
			EventHandler idle = null;
			// Runs on each idle tick while BrowseForItem waits. It does nothing until
			// frmNodeBrowser is visible, then acts once and closes the form through its OK button.
			idle = delegate
			{
				foreach (Form f in Application.OpenForms)
				{
					if (f.GetType().Name != "frmNodeBrowser" || !f.Visible) continue;
					// Unhooking before clicking OK stops the handler from running again on later
					// idle ticks.
					Application.Idle -= idle;
					TreeView tree = (TreeView)f.Controls.Find("tvNodes", true)[0];
					TreeNode root = tree.Nodes[0];
					listed = new string[root.Nodes.Count];
					for (int i = 0; i < listed.Length; i++)
					{
						// A node with children of its own gets a trailing +, so Reports, which has
						// Monthly beneath it, reads "Reports+" and Archive reads "Archive".
						listed[i] = root.Nodes[i].Text + (root.Nodes[i].Nodes.Count > 0 ? "+" : "");
						if (root.Nodes[i].Text == "Archive")
							tree.SelectedNode = root.Nodes[i];
					}
					((Button)f.Controls.Find("cmdOK", true)[0]).PerformClick();
					return;
				}
			};
			Application.Idle += idle;

			int picked = ReportDeskBrowser.BrowseForItem("Pick a folder", new int[0], 0, _admin);

			// AreEquivalent ignores order, so the check does not depend on how the browser sorts
			// the folders.
			CollectionAssert.AreEquivalent(new[] { "Reports+", "Archive" }, listed);
			Assert.AreEqual(archive.NodeID, picked);
		}
	}
}
