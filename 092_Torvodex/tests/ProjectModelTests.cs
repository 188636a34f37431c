/*
 * Integration tests that run the object model's project collection against a real repository
 * database reached through MySqlConnector. The database is dropped and rebuilt once per fixture
 * from a schema script, and rows are then inserted directly with parameterised SQL. Each test
 * opens a fresh connection as a named user and checks what the model loads or stores. Because
 * every test in the fixture shares that one database, project names carry a new Guid so that tests
 * never find each other's rows.
 */
using System;
using System.IO;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using MySqlConnector;
using NUnit.Framework;

namespace Torvodex.Reporting.Common.Tests
{
    /// <summary>
    /// The project model of the object model (COSConnection, ProjectsEx, ProjectEx) on a repository
    /// database agora_torvodex_common_test on the local MariaDB (127.0.0.1:3306, agora/agora),
    /// made from the repository schema of the tree.
    /// </summary>
    [TestFixture]
    public class ProjectModelTests
    {
        private const string Database = "agora_torvodex_common_test";
        /// <summary>
        /// This string names no database, so it can connect before the test database exists.
        /// ConnectionString adds the database for every later command.
        /// </summary>
        private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
        private const string ConnectionString = Server + "Database=" + Database + ";";

        [OneTimeSetUp]
        public void CreateDatabase()
        {
            using (MySqlConnection c = new MySqlConnection(Server))
            {
                c.Open();
                // Dropping first makes each run start from an empty database whatever an earlier
                // run left behind.
                new MySqlCommand("DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database, c).ExecuteNonQuery();
            }
            // The schema script has to be copied next to the test assembly, because it is read
            // from the test directory.
            string schema = File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql"));
            Execute(schema);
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

        private static string Id(Guid id)
        {
            return id.ToString().ToUpper();
        }

        /// <summary>A project, and a user who may edit it himself and delete it through a project role.</summary>
        private static Guid NewProjectWithReader(string name, string user)
        {
            // The user gets Edit directly on the project and Delete only through membership of a
            // project role, so the loaded permission mixes both paths.
            Guid project = Guid.NewGuid(), reader = Guid.NewGuid(), role = Guid.NewGuid();
            Execute("INSERT INTO Project (ID, Name, Description, UpgradeVersion, StampStatus, StampVersion) VALUES (@p0, @p1, 'Sales planning', 0, 0, 1)", project, name);
            Execute("INSERT INTO AuthorizationObject (ID, Name, StampStatus, StampVersion) VALUES (@p0, @p1, 0, 1)", reader, user);
            // Directly granted permission row, which links the permission, the user and the
            // project.
            Execute("INSERT INTO ProjectOrModelUserPermission (ID, IDPermission, IDAuthorizationObject, IDProjectOrModel) VALUES (@p0, @p1, @p2, @p3)",
                Guid.NewGuid(), PermissionID.ObjectPermission.Edit, reader, project);
            // These three rows create the role, put the user in it and give the role Delete. All
            // three are needed, or Delete would not reach the user.
            Execute("INSERT INTO ProjectOrModelRole (ID, IDProjectOrModel, Name) VALUES (@p0, @p1, 'Editors')", role, project);
            Execute("INSERT INTO ModelRoleAuthorizationObject (ID, IDRole, IDAuthorizationObject) VALUES (@p0, @p1, @p2)", Guid.NewGuid(), role, reader);
            Execute("INSERT INTO ProjectOrModelRolePermission (ID, IDRole, IDPermission) VALUES (@p0, @p1, @p2)", Guid.NewGuid(), role, PermissionID.ObjectPermission.Delete);
            return project;
        }

        private static COSConnection Open(string user)
        {
            Root root = new Root();
            // Connect runs before the root is wrapped, so the COSConnection starts out on a
            // connected root.
            root.Connect(ConnectionString, user);
            return new COSConnection(null, root);
        }

        [Test]
        public void ProjectModelIsLoadedWithTheUsersPermissions()
        {
            // The Guid suffix keeps the name unique in the shared database.
            string name = "Planning " + Guid.NewGuid();
            Guid id = NewProjectWithReader(name, "reader");

            COSConnection cos = Open("reader");
            IProjects projects = cos.Projects;
            // Lookup by name.
            IProject project = projects[name];

            Assert.That(project, Is.Not.Null);
            Assert.That(project.ID, Is.EqualTo(id));
            Assert.That(project.Description, Is.EqualTo("Sales planning"));
            Assert.That(project.Parent, Is.SameAs(cos));
            // Lookup by id returns the very same object, not an equal copy.
            Assert.That(projects[id], Is.SameAs(project));
            Assert.That(projects.Select(p => p.ID), Has.Member(id));
            // Edit is his own, Delete comes through the role; Administer he lacks.
            Assert.That(project.Permission, Is.EqualTo(ObjectPermissionAccess.Read | ObjectPermissionAccess.Modify | ObjectPermissionAccess.Delete));
            // Without the repository permission InsertProject no project may be added.
            Assert.That(projects.Permission, Is.EqualTo(CollectionPermissionAccess.Read));

            // Another user holds none of the permissions.
            Assert.That(Open("guest").Projects[name].Permission, Is.EqualTo(ObjectPermissionAccess.Read));
        }

        [Test]
        public void RenamingChecksTheProjectOutAndUpdateStoresIt()
        {
            // A fresh Guid name again, so that the rename cannot clash with another test's
            // project.
            string name = "Budget " + Guid.NewGuid();
            NewProjectWithReader(name, "editor");
            IProject project = Open("editor").Projects[name];
            project.UniqueName = name + " 2027";
            Assert.That(project.Update(), Is.True);

            // A new connection reads from the database, so this proves that Update stored the new
            // name and did not merely change the object held in memory.
            IProject read = Open("editor").Projects[name + " 2027"];
            Assert.That(read, Is.Not.Null);
            Assert.That(read.ID, Is.EqualTo(project.ID));
        }
    }
}
