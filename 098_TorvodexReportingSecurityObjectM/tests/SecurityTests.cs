/*
 * Builds a fresh repository database once per fixture and gives the tests helpers to insert rows
 * with raw SQL and to open the security object model on it. The class is partial and shares these
 * helpers with other test files. CreateDatabase drops and recreates the database, then runs the
 * schema script. Insert builds a parameterised INSERT with a new Guid as ID and sends it through
 * Execute. Open connects a Root and wraps it in a COSConnection and a SecuritySubSystem. Rows pile
 * up across tests, so tests add a Guid suffix to the names they later look up.
 */
using System;
using System.IO;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using MySqlConnector;
using NUnit.Framework;

namespace Torvodex.Reporting.SecurityObjectModel.Tests
{
    /// <summary>
    /// Users, groups, roles and permissions of the security object model on a repository database
    /// agora_torvodex_security_test on the local MariaDB (127.0.0.1:3306, agora/agora), made from
    /// the repository schema of the tree.
    /// </summary>
    [TestFixture]
    public partial class SecurityTests
    {
        private const string Database = "agora_torvodex_security_test";
        private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
        /// <summary>
        /// ConnectionString names the database, so it works only after CreateDatabase has created
        /// it; Server alone connects without choosing a database.
        /// </summary>
        private const string ConnectionString = Server + "Database=" + Database + ";";

        // Ids of the authorization object types ManualUser and ManualGroup (EAuthorizationObjectType).
        private static readonly Guid UserType = new Guid("CBDF3849-24F6-4162-A1CF-40820E174BFA");
        /// <summary>
        /// These ids are written into IDAuthorizationObjectType to mark inserted authorization
        /// objects as users or groups.
        /// </summary>
        private static readonly Guid GroupType = new Guid("57E2F1AA-9E96-46B4-9E11-C437711F1A98");

        [OneTimeSetUp]
        public void CreateDatabase()
        {
            // Connects without a database, since the test database may not exist yet.
            using (MySqlConnection c = new MySqlConnection(Server))
            {
                c.Open();
                // Both statements run in one command, built from constants only.
                new MySqlCommand("DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database, c).ExecuteNonQuery();
            }
            // The schema script is read from the test output directory, so it has to be copied
            // there.
            Execute(File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql")));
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
            // The marks start at @p1 because @p0 is taken by the generated id.
            string marks = string.Join(", ", Enumerable.Range(1, values.Length).Select(i => "@p" + i));
            Execute("INSERT INTO `" + table + "` (ID, " + columns + ") VALUES (@p0, " + marks + ")", new object[] { id }.Concat(values).ToArray());
            return id;
        }

        private static SecuritySubSystem Open(out COSConnection cos)
        {
            Root root = new Root();
            root.Connect(ConnectionString, "admin");
            // cos is handed back through out so that tests can reach Projects and Root.
            cos = new COSConnection(null, root);
            // Tests that need only cos call Open and discard this return value.
            return new SecuritySubSystem(new SecurityConnection(cos), null);
        }

        [Test]
        public void UsersRolesComeFromHimAndHisGroupsOnce()
        {
            string suffix = Guid.NewGuid().ToString("N");
            Guid project = Insert("Project", "Name", "Forecast " + suffix);
            Guid other = Insert("Project", "Name", "Actuals " + suffix);
            // The Name carries the suffix and is the key used for the later lookup, while Identity
            // stays plain.
            Guid ann = Insert("AuthorizationObject", "Name, Identity, Active, AddedByLogon, IDAuthorizationObjectType", "ann" + suffix, "ann", true, false, UserType);
            Guid controllers = Insert("AuthorizationObject", "Name, Identity, Active, AddedByLogon, IDAuthorizationObjectType", "controllers" + suffix, "controllers", true, false, GroupType);
            // This membership row makes ann a member of controllers, which is how her group's
            // roles reach her.
            Insert("SsoManualUserManualGroup", "IDManualUser, IDManualGroup", ann, controllers);
            Guid viewers = Insert("ProjectOrModelRole", "IDProjectOrModel, Name", project, "Viewers");
            Guid editors = Insert("ProjectOrModelRole", "IDProjectOrModel, Name", project, "Editors");
            Guid auditors = Insert("ProjectOrModelRole", "IDProjectOrModel, Name", other, "Auditors");
            Insert("ModelRoleAuthorizationObject", "IDRole, IDAuthorizationObject", viewers, ann);
            Insert("ModelRoleAuthorizationObject", "IDRole, IDAuthorizationObject", editors, ann);
            // Editors is given to both ann and her group, so the effective roles must hold it only
            // once.
            Insert("ModelRoleAuthorizationObject", "IDRole, IDAuthorizationObject", editors, controllers);
            // Auditors belongs to the other project and must stay out of ann's roles for Forecast.
            Insert("ModelRoleAuthorizationObject", "IDRole, IDAuthorizationObject", auditors, controllers);

            COSConnection cos;
            Open(out cos);
            IProject forecast = cos.Projects["Forecast " + suffix];
            // AuthorizationObjects is indexed by name, and the as cast yields null if the object
            // is not a user, which the next assert catches.
            IUser user = cos.Root.AuthorizationObjects["ann" + suffix] as IUser;

            Assert.That(user, Is.Not.Null);
            Assert.That(user.Type, Is.EqualTo(SecurityEntityType.User));
            IGroup group = user.Groups.Single();
            Assert.That(group.Type, Is.EqualTo(SecurityEntityType.Group));
            Assert.That(group.Name, Is.EqualTo("controllers" + suffix));

            // His own roles and his group's; Editors (his and the group's) once; the group's role in
            // the other project stays out.
            Assert.That(user.GetEffectiveRoles(forecast).Select(r => r.Name), Is.EquivalentTo(new[] { "Viewers", "Editors" }));
            // GetRoles counts only ann's direct roles, Viewers and Editors, without those that
            // come through her group.
            Assert.That(user.GetRoles(forecast).Count, Is.EqualTo(2));
            // The group's effective roles in Actuals hold only Auditors; Editors belongs to
            // Forecast.
            Assert.That(group.GetEffectiveRoles(cos.Projects["Actuals " + suffix]).Select(r => r.ID), Is.EqualTo(new[] { auditors }));
        }

        [Test]
        public void AvailablePermissionsFollowTheKindOfObject()
        {
            // Contains is checked by ID, so permissions left by other tests do not disturb the
            // checks.
            Guid project = Insert("Permission", "Type, Name", PermissionTypeID.ProjectPermission, "Open project");
            Guid edit = Insert("Permission", "Type, Name, Description", PermissionTypeID.ObjectPermission, "Edit report", "May change the report");

            COSConnection cos;
            SecuritySubSystem security = Open(out cos);

            IPermissions forProjects = security.GetAvailablePermissions(SecurityObject.Project);
            Assert.That(forProjects.Contains(project), Is.True);
            Assert.That(forProjects.Contains(edit), Is.False);

            // Single is filtered by ID because other Report permissions may already exist in the
            // shared database.
            IPermission forReports = security.GetAvailablePermissions(SecurityObject.Report).Single(p => p.ID == edit);
            Assert.That(forReports.LocalizedName, Is.EqualTo("Edit report"));
            Assert.That(forReports.Description, Is.EqualTo("May change the report"));
        }
    }
}
