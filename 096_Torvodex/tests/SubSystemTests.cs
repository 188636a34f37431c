/*
 * Holds the shared fixture of the partial SubSystemTests class. CreateDatabase rebuilds the
 * repository once before any test, Execute runs parameterised SQL, and LogIn writes a project with
 * one data source and opens it. Application, Connection, Callback and Bridge stand in for the
 * host; Callback hands the subsystem the Bridge, whose Open builds the stub server and runs the
 * test's Fill on it. LogIn has to set the callback before the alias logs in, because the login
 * opens the server through that bridge.
 */
using System;
using System.IO;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using MySqlConnector;
using NUnit.Framework;
using Torvodex.List;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.SecurityObjectModel;

namespace Torvodex.Reporting.OlapObjectModel.Tests
{
    /// <summary>
    /// A project of a repository database agora_olapobjectmodel_test on the local MariaDB, opened
    /// through the object model (092) as the host opens it: its OLAP subsystem is installed, takes
    /// the host's callback, and a database alias of the project logs in to the OLAP server
    /// (stubs/OlapServer) that the host's driver bridge opens.
    /// </summary>
    [TestFixture]
    public partial class SubSystemTests
    {
        private const string Database = "agora_olapobjectmodel_test";
        private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
        /// <summary>
        /// Server names no database, so CreateDatabase can drop and create it; this constant
        /// appends "Database=agora_olapobjectmodel_test;" for every other call.
        /// </summary>
        private const string ConnectionString = Server + "Database=" + Database + ";";

        // What the host hands in: the application, its connection, the callback and the driver bridge.
        private class Application : IApplicationInfo
        {
            public ApplicationType Type { get { return ApplicationType.onVision; } }
            public Version Version { get { return new Version(10, 3, 1, 204); } }
            public string ShortVersion { get { return "10.3"; } }
            public string LongVersion { get { return "10.3.1.204"; } }
            public string Path { get { return "."; } }
            public string RegistryRoot { get { return ApplicationInfoHelper.RegistryRoot(ApplicationType.onVision); } }
        }

        private class Connection : IApplicationConnection
        {
            /// <summary>
            /// Each Connection builds its own root object over a new Application, and Parent
            /// returns it.
            /// </summary>
            private readonly IObjectModelRoot root = new ObjectModelRoot(new Application(), null);
            public IObjectModelRoot Parent { get { return root; } }
            AlnoLix.ObjectModel.ICOSConnection IApplicationConnection.Connection { get { return null; } }
            public AlnoLix.ObjectModel.IProject Project { get { return null; } }
            public bool LogOut() { return true; }
        }

        private class Bridge : IDatabaseDriverBridge
        {
            public string Opened;
            /// <summary>
            /// Defaults to doing nothing, so a test that sets no Fill opens the server without
            /// adding any members.
            /// </summary>
            public Action<OlapServer.OlapServer> Fill = server => { };

            public object Open(DatabaseDescriptor descriptor, string connectionString, string user, string password)
            {
                // Records the provider and connection string as they reach the driver, e.g. "AS "
                // followed by the data source's string, for
                // AProjectHasItsOlapSubSystemAndAnAliasLogsIn to check.
                Opened = descriptor.Provider + " " + connectionString;
                OlapServer.OlapServer server = new OlapServer.OlapServer(descriptor);
                Fill(server);
                return server;
            }
        }

        private class Callback : IOlapSubSystemCallback
        {
            public int DatabaseCacheSize { get { return 4; } }
            public int MaximumListMemberCount { get { return 0; } }
            public bool OlapServerDoNotDeleteOnZero { get { return false; } }
            public Torvodex.List.Executor.IListExecutorCallback ListExecutorCallback { get { return null; } }
            public readonly Bridge Bridge = new Bridge();
            public IDatabaseDriverBridge DatabaseDriverBridge { get { return Bridge; } }
            /// <summary>
            /// Only aliases of type AS are supported, whatever the driver.
            /// </summary>
            public bool IsAliasSupported(DatabaseAliasType type, ProviderDriver driver) { return type == DatabaseAliasType.AS; }
            public bool IsListSupported(ListType type) { return true; }
            public bool ClientCacheEnabled { get { return false; } }
            public event EventHandler<SettingChangedEventArgs> SettingChanged { add { } remove { } }
        }

        private static void Execute(string connectionString, string sql, params object[] values)
        {
            // Each call opens a new connection, which using closes; each value binds to @p0, @p1,
            // … in the order given, so (id, name) fill @p0 and @p1.
            using (MySqlConnection c = new MySqlConnection(connectionString))
            {
                c.Open();
                MySqlCommand cmd = new MySqlCommand(sql, c);
                for (int i = 0; i < values.Length; i++)
                    cmd.Parameters.AddWithValue("@p" + i, values[i]);
                cmd.ExecuteNonQuery();
            }
        }

        [OneTimeSetUp]
        public void CreateDatabase()
        {
            // The drop and the create run as two statements in one command, against the server
            // with no database selected.
            Execute(Server, "DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database);
            // Loads the schema script, read from the test directory, into the fresh database.
            Execute(ConnectionString, File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql")));
        }

        /// <summary>The alias "Sales" of a new project, opened as the host opens it, logged in with the callback.</summary>
        private static IDatabaseAlias LogIn(Callback callback, out IProject opened)
        {
            string name = "Sales " + Guid.NewGuid();
            string project = Guid.NewGuid().ToString().ToUpper();
            Execute(ConnectionString, "INSERT INTO Project (ID, Name, Description, UpgradeVersion, StampStatus, StampVersion) VALUES (@p0, @p1, '', 0, 0, 1)", project, name);
            // The data source's provider ID is a fresh random Guid, and its name "Sales" is the
            // name the alias is read by below.
            Execute(ConnectionString, "INSERT INTO ProjectDataSource (ID, IDProject, IDDatabaseProvider, Name, ConnectionString, StampStatus, StampVersion) VALUES (@p0, @p1, @p2, 'Sales', 'Data Source=127.0.0.1;Catalog=Sales', 0, 1)",
                Guid.NewGuid().ToString().ToUpper(), project, Guid.NewGuid().ToString().ToUpper());

            Root root = new Root();
            root.Connect(ConnectionString, "admin");
            COSConnection cos = new COSConnection(new Connection(), root);
            // The security subsystem is built over cos before any project is read, in the same
            // order as ProjectWithReports.
            new SecuritySubSystem(new SecurityConnection(cos), null);

            opened = cos.Projects[name];
            IOlapSubSystem olap = opened.SubSystems[SubSystemType.Olap] as IOlapSubSystem;
            Assert.That(olap, Is.Not.Null);
            // The callback goes in after the subsystem is fetched and before DatabaseAliases is
            // read and Login runs.
            Assert.That(opened.SubSystems.SetSubSystemCallback(SubSystemType.Olap, callback), Is.True);
            IDatabaseAlias alias = olap.DatabaseAliases["Sales"];
            Assert.That(alias.Login(), Is.True);
            return alias;
        }

        [Test]
        public void AProjectHasItsOlapSubSystemAndAnAliasLogsIn()
        {
            Callback callback = new Callback();
            IProject opened;
            IDatabaseAlias alias = LogIn(callback, out opened);

            Assert.That(opened.SubSystems[SubSystemType.Reporting], Is.Not.Null);
            Assert.That(alias.Connected, Is.True);
            // IgnoreCase covers the whole chain, so the stored "Catalog=Sales" matches
            // "catalog=Sales".
            Assert.That(callback.Bridge.Opened, Does.StartWith("AS ").And.Contain("catalog=Sales").IgnoreCase);
        }
    }
}
