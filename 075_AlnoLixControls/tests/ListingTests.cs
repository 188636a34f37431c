/*
 * Builds a fresh repository database from the schema script and fills it with one project, three
 * authorization objects, three permissions, two roles and one direct grant. It then opens
 * frmListing in three ways and checks the HTML that its ctlOverviewHTML produced. Setup runs once
 * for the fixture, and the tests share only project, ann and bob. Each listing is read from the
 * form by walking its control tree, and the form is disposed afterwards.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AlnoLix.Tree;
using MySqlConnector;
using NUnit.Framework;

namespace AlnoLix.Controls.Tests
{
	/// <summary>
	/// The permission listing of a project on a repository database agora_alnolix_controls_test on
	/// the local MariaDB (127.0.0.1:3306, agora/agora), made from the repository schema of the tree:
	/// project Forecast with role Viewers (member group controllers, permission Open) and role
	/// Editors (member bob, permission Edit), and permission Export given to ann directly; ann is a
	/// member of controllers.
	/// </summary>
	[TestFixture]
	public class ListingTests
	{
		private const string Database = "agora_alnolix_controls_test";
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
		private const string ConnectionString = Server + "Database=" + Database + ";";

		// Ids of the authorization object types ManualUser and ManualGroup (EAuthorizationObjectType).
		private static readonly Guid UserType = new Guid("CBDF3849-24F6-4162-A1CF-40820E174BFA");
		private static readonly Guid GroupType = new Guid("57E2F1AA-9E96-46B4-9E11-C437711F1A98");

		private Project project;
		private AuthorizationObject ann;
		private Guid bob;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			using (MySqlConnection c = new MySqlConnection(Server))
			{
				c.Open();
				// Dropping first means every run starts from an empty database, even when an
				// earlier run left one behind; this connection names no database because the
				// database is being created.
				new MySqlCommand("DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database, c).ExecuteNonQuery();
			}
			Execute(File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql")));

			Guid forecast = Insert("Project", "Name", "Forecast");
			// Values bind in order to the listed columns, so "ann", "ann", true, false, UserType
			// fill Name, Identity, Active, AddedByLogon and IDAuthorizationObjectType.
			Guid annID = Insert("AuthorizationObject", "Name, Identity, Active, AddedByLogon, IDAuthorizationObjectType", "ann", "ann", true, false, UserType);
			bob = Insert("AuthorizationObject", "Name, Identity, Active, AddedByLogon, IDAuthorizationObjectType", "bob", "bob", true, false, UserType);
			Guid controllers = Insert("AuthorizationObject", "Name, Identity, Active, AddedByLogon, IDAuthorizationObjectType", "controllers", "controllers", true, false, GroupType);
			// Makes ann a member of controllers, the only path by which ann reaches role Viewers
			// in the effective-permission test.
			Insert("SsoManualUserManualGroup", "IDManualUser, IDManualGroup", annID, controllers);
			Guid open = Insert("Permission", "Type, Name", PermissionTypeID.ProjectPermission, "Open");
			Guid edit = Insert("Permission", "Type, Name", PermissionTypeID.ProjectPermission, "Edit");
			Guid export = Insert("Permission", "Type, Name", PermissionTypeID.ProjectPermission, "Export");
			Guid viewers = Insert("ProjectOrModelRole", "IDProjectOrModel, Name", forecast, "Viewers");
			Guid editors = Insert("ProjectOrModelRole", "IDProjectOrModel, Name", forecast, "Editors");
			Insert("ModelRoleAuthorizationObject", "IDRole, IDAuthorizationObject", viewers, controllers);
			Insert("ModelRoleAuthorizationObject", "IDRole, IDAuthorizationObject", editors, bob);
			Insert("ProjectOrModelRolePermission", "IDRole, IDPermission", viewers, open);
			Insert("ProjectOrModelRolePermission", "IDRole, IDPermission", editors, edit);
			// The one direct grant: Export to ann on Forecast.
			Insert("ProjectOrModelUserPermission", "IDProjectOrModel, IDAuthorizationObject, IDPermission", forecast, annID, export);

			Root root = new Root();
			root.Connect(ConnectionString, "admin");
			// project and ann are read back through Root after Connect, so the listings see what
			// the inserts wrote.
			project = root.Projects["Forecast"];
			ann = root.AuthorizationObjects["ann"];
		}

		private static void Execute(string sql, params object[] values)
		{
			using (MySqlConnection c = new MySqlConnection(ConnectionString))
			{
				c.Open();
				MySqlCommand cmd = new MySqlCommand(sql, c);
				for (int i = 0; i < values.Length; i++)
					cmd.Parameters.AddWithValue("@p" + i, values[i] is Guid ? values[i].ToString().ToUpper() : values[i]);
				cmd.ExecuteNonQuery();
			}
		}

		private static Guid Insert(string table, string columns, params object[] values)
		{
			Guid id = Guid.NewGuid();
			// For three values this gives "@p1, @p2, @p3"; @p0 stays free for the new ID.
			string marks = string.Join(", ", Enumerable.Range(1, values.Length).Select(i => "@p" + i));
			// The new ID is put in front of the values so that it binds to @p0 and lands in the ID
			// column.
			Execute("INSERT INTO `" + table + "` (ID, " + columns + ") VALUES (@p0, " + marks + ")", new object[] { id }.Concat(values).ToArray());
			return id;
		}

		/// <summary>The listing the form shows.</summary>
		private static string Listing(Form form)
		{
			using (form)
			{
				// Single fails the test when the form hosts no overview control or more than one;
				// Html is read before the using disposes the form.
				return All(form).OfType<ctlOverviewHTML>().Single().Html;
			}
		}

		private static System.Collections.Generic.IEnumerable<Control> All(Control parent)
		{
			foreach (Control c in parent.Controls)
			{
				// Depth-first: each control is yielded before its own children.
				yield return c;
				foreach (Control inner in All(c))
					yield return inner;
			}
		}

		[Test]
		public void AProjectsListingNamesItsRolesMembersAndPermissions()
		{
			string html = Listing(new frmListing(project));

			// A role row holds the role, then its members, then its permissions, and must match
			// exactly.
			Assert.That(html, Does.Contain("<tr><td>Editors</td><td>bob</td><td>Edit</td></tr>"));
			Assert.That(html, Does.Contain("<tr><td>Viewers</td><td>controllers</td><td>Open</td></tr>"));
			Assert.That(html, Does.Contain("<tr><td>ann</td><td>Export</td></tr>"));
		}

		[Test]
		public void AListingLimitedToAuthorizationObjectsLeavesTheOthersOut()
		{
			// Limited to bob, role Viewers has no member left and is skipped, and ann's direct
			// Export is filtered out.
			string html = Listing(new frmListing(project, new ArrayList { bob }));

			Assert.That(html, Does.Contain("<tr><td>Editors</td><td>bob</td><td>Edit</td></tr>"));
			Assert.That(html, Does.Not.Contain("Viewers").And.Not.Contain("Export"));
		}

		[Test]
		public void EffectivePermissionsComeDirectlyAndThroughTheGroupsRoles()
		{
			frmListing form = new frmListing(project, ann);
			Assert.That(form.Text, Does.EndWith("[ann]"));
			string html = Listing(form);

			// ann holds Open only through group controllers, so the grant names the group; Export
			// is granted to ann herself and so reads "directly".
			Assert.That(html, Does.Contain("<tr><td>Open</td><td>role Viewers (group controllers)</td></tr>"));
			Assert.That(html, Does.Contain("<tr><td>Export</td><td>directly</td></tr>"));
			// No "Edit" anywhere also rules out the Editors row, since bob is its only member.
			Assert.That(html, Does.Not.Contain("Edit"));
		}
	}
}
