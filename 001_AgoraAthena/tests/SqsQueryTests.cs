using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Agora.Athena.Connections;
using Agora.Athena.Datasources;
using NUnit.Framework;

namespace Agora.Athena.Tests
{
    /// <summary>
    /// An SQSLINK formula run against the engine's sample product (017's src/Database scripts, in a
    /// MariaDB database of its own reached through ODBC driver "MariaDB Unicode"), behind the
    /// engine's licence gate as 018's test helper LocalSession sets it up: the client settings
    /// store and install folder as the setup leaves them, the engine's start steps after its
    /// development-key check and the gateway's session objects as its SessionStart builds them.
    /// The key check stays closed. That session is the one engine connection of Athena's pool,
    /// as Connect leaves a connection whose SessionStart succeeded; the formula's own logon
    /// (ANNA / secret1) and query then run through Athena's code.
    /// </summary>
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class SqsQueryTests
    {
        private const string LS_REG_KEY = @"Software\Vision\LsAgEg10";
        private const string SERVER = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;UID=agora;PWD=agora";
        private const BindingFlags ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
        private string _database;
        private string _dir;
        private Agora.Gateway.csAgora _client;
        private readonly Dictionary<string, object> _saved = new Dictionary<string, object>();

        private static void SqlRun(string connectionString, string script)
        {
            using (var con = new OdbcConnection(connectionString))
            {
                con.Open();
                foreach (var statement in Statements(script))
                    using (var cmd = con.CreateCommand())
                    {
                        cmd.CommandText = statement;
                        cmd.ExecuteNonQuery();
                    }
            }
        }

        private static IEnumerable<string> Statements(string script)
        {
            return script.Split(';').Select(s => string.Join("\n", s.Split('\n').Where(l => !l.Trim().StartsWith("--")))).Where(s => s.Trim() != "");
        }

        private static string Script(string name)
        {
            return File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, name));
        }

        /// <summary>Runs work while a timer closes every window that comes up (the engine's message boxes).</summary>
        private static T Dismissing<T>(Func<T> work)
        {
            var ticker = new Timer { Interval = 200 };
            ticker.Tick += (s, e) => { foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) f.Close(); };
            ticker.Start();
            try { return work(); }
            finally { ticker.Stop(); ticker.Dispose(); }
        }

        private static object Member(object target, string name)
        {
            for (var type = target.GetType(); type != null; type = type.BaseType)
            {
                var field = type.GetField(name, ANY);
                if (field != null) return field.GetValue(target);
            }
            return null;
        }

        private T Initialised<T>(T target)
        {
            target.GetType().GetMethod("Initialize", ANY).Invoke(target, new object[] { _client });
            return target;
        }

        [OneTimeSetUp]
        public void EngineStart()
        {
            _database = "AGORA_ATHENA_TEST_" + Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper();
            SqlRun(SERVER, "CREATE DATABASE " + _database);
            SqlRun(SERVER + ";Database=" + _database, Script("Engine.sql") + ";" + Script("SampleProduct.sql"));
            _dir = Path.Combine(Path.GetTempPath(), "agora_athena_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_dir);
            File.WriteAllBytes(Path.Combine(_dir, "VSetupSQS.exe"), new byte[0]);
            var store = "Data Source=" + Path.Combine(_dir, "client.db");
            var rows = Statements(Script("ClientSettings.sql")).ToList();
            foreach (var row in new[] { "ProductCode=Vision", "ProductDesc=Vision", "Engine=MYSQL", "Enabled=Yes", "Visible=Yes", "Status=0",
                                        "DSN=" + SERVER + ";Database=" + _database, "Database=" + _database })
            {
                var at = row.IndexOf('=');
                rows.Add("INSERT INTO \"Register\" VALUES('AL_CON', 'Vision:" + row.Substring(0, at) + "', '" + row.Substring(at + 1) + "')");
            }
            using (var con = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection())
            {
                con.ConnectionString = store;
                con.Open();
                foreach (var text in rows)
                    using (var cmd = con.CreateCommand())
                    {
                        cmd.CommandText = text;
                        cmd.ExecuteNonQuery();
                    }
            }
            using (var key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY))
            {
                foreach (var item in new[] { "ClientDatabaseProvider", "ClientDatabaseConnectionString", "ProgInstallDir" })
                    _saved[item] = key.GetValue(item);
                key.SetValue("ClientDatabaseProvider", "Mono.Data.Sqlite");
                key.SetValue("ClientDatabaseConnectionString", store);
                key.SetValue("ProgInstallDir", _dir);
            }

            // What the engine connection's SessionStart does once the key check has passed.
            _client = new Agora.Gateway.csAgora();
            _client.System.SilentRunning = true;
            string message = "";
            Assert.That(Dismissing(() => _client.System.ClientStart(ref message)), Is.True, message);
            _client.LocalClient.Engine.System.SilentRunning = true;
            var engineBase = Member(_client.LocalClient.Engine, "EngineBase");
            var result = Dismissing(() =>
            {
                engineBase.GetType().GetMethod("Main").Invoke(engineBase, null);
                var control = Member(engineBase, "ec");
                control.GetType().GetField("Application").SetValue(control, Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES);
                return (Agora.Engine.csEngineConstants.LS_START)engineBase.GetType().GetMethod("SystemStart").Invoke(engineBase, new object[] { false });
            });
            Assert.That(result, Is.EqualTo(Agora.Engine.csEngineConstants.LS_START.IS_OK), _client.LocalClient.Engine.System.SilentRunningErrorMessage);
            var id = Guid.NewGuid().ToString();
            _client.System.GetType().GetField("_SessionID", ANY).SetValue(_client.System, id);
            _client.System.GetType().GetField("_ApplicationID", ANY).SetValue(_client.System, Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES);
            _client.LocalClient.Engine.System.SessionId = id;
            _client.Fenteno.System = Initialised(new Agora.Gateway.csAlriVikystem());
            _client.Fenteno.Product = Initialised(new Agora.Gateway.csFentenoProduct());
            _client.Fenteno.Table = Initialised(new Agora.Gateway.csFentenoTable());
            _client.Fenteno.Query = Initialised(new Agora.Gateway.csFentenoQuery());
            _client.Fenteno.Tree = Initialised(new Agora.Gateway.csFentenoTree());
            _client.Fenteno.Category = Initialised(new Agora.Gateway.csFentenoCategory());
            Dismissing(() => _client.LocalClient.Engine.User.Create("ANNA", "Anna Analyst", "secret1", Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, true, 0, "", 0, false, false));

            // Athena's pool of one connection, connected to that session.
            var manager = AthenaConnectionManager.Instance;
            manager.EngineConnectionString = "URL=LocalClient";
            manager.EngineConnectionPoolSize = 1;
            manager.InitEngineConnections(false);
            var connection = ((List<AthenaAgoraEngineConnection>)Member(manager, "_engineConnections")).Last();
            typeof(AthenaAgoraEngineConnection).GetField("_Engine", ANY).SetValue(connection, _client);
            typeof(AthenaAgoraEngineConnection).GetField("_connected", ANY).SetValue(connection, true);
        }

        [OneTimeTearDown]
        public void EngineStop()
        {
            ((List<AthenaAgoraEngineConnection>)Member(AthenaConnectionManager.Instance, "_engineConnections")).Clear();
            try { SqlRun(SERVER, "DROP DATABASE IF EXISTS " + _database); } catch { }
            using (var key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY))
                foreach (var item in _saved)
                    if (item.Value == null) key.DeleteValue(item.Key, false); else key.SetValue(item.Key, item.Value);
            try { Directory.Delete(_dir, true); } catch { }
        }

        [Test]
        public void SqsLinkReadsTheSampleDatabase()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "ANNA", "secret1");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            sheet.SetFormulaAt("A1", "C002");
            sheet.SetFormulaAt("B1", "=SQSLINK(\"SET QUERYMODE DETAIL_REPORT SELECT [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER] WHERE [Vision.SA_CUSTOMER.CUST_CODE] = '\"&A1&\"'\")");
            Dismissing(() => { wb.Recalculate(); return 0; });
            Assert.AreEqual("Birch Supplies", sheet.GetCellAt(0, 1).GetString());
        }
    }
}
