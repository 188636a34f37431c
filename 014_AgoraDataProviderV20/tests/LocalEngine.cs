using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using NUnit.Framework;

namespace Agora.DataProvider.V20.Tests
{
    /// <summary>
    /// The local engine behind its licence gate for the provider's tests, set up as 018's test
    /// helper LocalSession does: the engine's server tables and sample product (017's
    /// src/Database scripts) in a MariaDB database of their own (ODBC driver "MariaDB Unicode"),
    /// the client settings store and install folder as the setup leaves them (HKLM
    /// Software\Vision\LsAgEg10), then the engine's start steps after its development-key check
    /// (its Main, the application recorded, its SystemStart) and the gateway's session objects as
    /// its SessionStart builds them after that check. The key check itself stays closed. One user,
    /// ANNA / secret1, is made. The started gateway session is handed to the provider's pool as a
    /// closed pooled connection for the connection string, which is the state InternalConnection
    /// leaves after its own session start and a Close.
    /// </summary>
    public class LocalEngine
    {
        private const string LS_REG_KEY = @"Software\Vision\LsAgEg10";
        public const string SERVER = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;UID=agora;PWD=agora";
        public const string CONNECTION = "URL=LocalClient;USERNAME=ANNA;PASSWORD=secret1";
        public string Database;
        public Agora.Gateway.csAgora Client;
        public InternalConnection Pooled;
        private string mDir;
        private readonly Dictionary<string, object> mSaved = new Dictionary<string, object>();
        private const BindingFlags ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        public static void SqlRun(string ConnectionString, string Script)
        {
            using (var Con = new OdbcConnection(ConnectionString))
            {
                Con.Open();
                foreach (var Statement in Script.Split(';'))
                {
                    var Command = string.Join("\n", Statement.Split('\n').Where(l => !l.Trim().StartsWith("--")));
                    if (Command.Trim() == "") continue;
                    using (var Cmd = Con.CreateCommand())
                    {
                        Cmd.CommandText = Command;
                        Cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        private static string Script(string Name)
        {
            return File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, Name));
        }

        /// <summary>Runs Work while a timer closes every window that comes up (the engine's message boxes).</summary>
        public static T Dismissing<T>(Func<T> Work)
        {
            var Ticker = new Timer { Interval = 200 };
            Ticker.Tick += (s, e) => { foreach (Form F in Application.OpenForms.Cast<Form>().ToList()) F.Close(); };
            Ticker.Start();
            try { return Work(); }
            finally { Ticker.Stop(); Ticker.Dispose(); }
        }

        private static object Member(object Target, string Name)
        {
            for (var Type = Target.GetType(); Type != null; Type = Type.BaseType)
            {
                var Field = Type.GetField(Name, ANY);
                if (Field != null) return Field.GetValue(Target);
            }
            return null;
        }

        private static void FieldSet(object Target, string Name, object Value)
        {
            Target.GetType().GetField(Name, ANY).SetValue(Target, Value);
        }

        private object Initialised(object Target)
        {
            Target.GetType().GetMethod("Initialize", ANY).Invoke(Target, new object[] { Client });
            return Target;
        }

        private void InstallPrepare()
        {
            Database = "AGORA_DATAPROVIDER_TEST_" + Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper();
            SqlRun(SERVER, "CREATE DATABASE " + Database);
            SqlRun(SERVER + ";Database=" + Database, Script("Engine.sql") + ";" + Script("SampleProduct.sql"));

            mDir = Path.Combine(Path.GetTempPath(), "agora_dataprovider_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(mDir);
            File.WriteAllBytes(Path.Combine(mDir, "VSetupSQS.exe"), new byte[0]);
            var Store = "Data Source=" + Path.Combine(mDir, "client.db");
            var Statements = new List<string>();
            foreach (var Statement in Script("ClientSettings.sql").Split(';'))
            {
                var Command = string.Join("\n", Statement.Split('\n').Where(l => !l.Trim().StartsWith("--")));
                if (Command.Trim() != "") Statements.Add(Command);
            }
            foreach (var Row in new[] { "ProductCode=Vision", "ProductDesc=Vision", "Engine=MYSQL", "Enabled=Yes", "Visible=Yes", "Status=0",
                                        "DSN=" + SERVER + ";Database=" + Database, "Database=" + Database })
            {
                var At = Row.IndexOf('=');
                Statements.Add("INSERT INTO \"Register\" VALUES('AL_CON', 'Vision:" + Row.Substring(0, At) + "', '" + Row.Substring(At + 1) + "')");
            }
            using (var Con = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection())
            {
                Con.ConnectionString = Store;
                Con.Open();
                foreach (var Text in Statements)
                    using (var Cmd = Con.CreateCommand())
                    {
                        Cmd.CommandText = Text;
                        Cmd.ExecuteNonQuery();
                    }
            }
            using (var Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY))
            {
                foreach (var Item in new[] { "ClientDatabaseProvider", "ClientDatabaseConnectionString", "ProgInstallDir" })
                    mSaved[Item] = Key.GetValue(Item);
                Key.SetValue("ClientDatabaseProvider", "Mono.Data.Sqlite");
                Key.SetValue("ClientDatabaseConnectionString", Store);
                Key.SetValue("ProgInstallDir", mDir);
            }
        }

        /// <summary>
        /// Prepared, the gateway session started in local mode as a passed key check leaves it,
        /// ANNA made, and the session pooled for CONNECTION.
        /// </summary>
        public static LocalEngine Start()
        {
            var S = new LocalEngine();
            S.InstallPrepare();
            S.Client = new Agora.Gateway.csAgora();
            var Direct = S.Client;
            Direct.System.SilentRunning = true;
            string Message = "";
            Assert.That(Dismissing(() => Direct.System.ClientStart(ref Message)), Is.True, Message);
            Direct.LocalClient.Engine.System.SilentRunning = true;
            var Base = Member(Direct.LocalClient.Engine, "EngineBase");
            var Result = Dismissing(() =>
            {
                Base.GetType().GetMethod("Main").Invoke(Base, null);
                var Control = Member(Base, "ec");
                Control.GetType().GetField("Application").SetValue(Control, Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES);
                return (Agora.Engine.csEngineConstants.LS_START)Base.GetType().GetMethod("SystemStart").Invoke(Base, new object[] { false });
            });
            Assert.That(Result, Is.EqualTo(Agora.Engine.csEngineConstants.LS_START.IS_OK), Direct.LocalClient.Engine.System.SilentRunningErrorMessage);
            // What the gateway's SessionStart does after the engine's start returned IS_OK.
            var Id = Guid.NewGuid().ToString();
            FieldSet(Direct.System, "_SessionID", Id);
            FieldSet(Direct.System, "_ApplicationID", Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES);
            Direct.LocalClient.Engine.System.SessionId = Id;
            Direct.Fenteno.System = (Agora.Gateway.csAlriVikystem)S.Initialised(new Agora.Gateway.csAlriVikystem());
            Direct.Fenteno.Product = (Agora.Gateway.csFentenoProduct)S.Initialised(new Agora.Gateway.csFentenoProduct());
            Direct.Fenteno.Table = (Agora.Gateway.csFentenoTable)S.Initialised(new Agora.Gateway.csFentenoTable());
            Direct.Fenteno.Query = (Agora.Gateway.csFentenoQuery)S.Initialised(new Agora.Gateway.csFentenoQuery());
            Direct.Fenteno.Tree = (Agora.Gateway.csFentenoTree)S.Initialised(new Agora.Gateway.csFentenoTree());
            Direct.Fenteno.Category = (Agora.Gateway.csFentenoCategory)S.Initialised(new Agora.Gateway.csFentenoCategory());
            Direct.Store.Server = (Agora.Gateway.csStoreServer)S.Initialised(new Agora.Gateway.csStoreServer());
            Direct.Store.Server.Blob = (Agora.Gateway.csStoreServerBlob)S.Initialised(new Agora.Gateway.csStoreServerBlob());
            Dismissing(() => Direct.LocalClient.Engine.User.Create("ANNA", "Anna Analyst", "secret1", Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, true, 0, "", 0, false, false));

            // The provider's InternalConnection as its constructor leaves it once SessionStart has
            // returned: the connection string parsed by its own code, the session and its ID; then
            // closed and free in the pool, as Close leaves it.
            S.Pooled = (InternalConnection)FormatterServices.GetUninitializedObject(typeof(InternalConnection));
            FieldSet(S.Pooled, "mConnectionString", CONNECTION);
            S.Pooled.GetType().GetMethod("ParseConnectionString", ANY).Invoke(S.Pooled, new object[] { CONNECTION });
            FieldSet(S.Pooled, "mAgora", Direct);
            FieldSet(S.Pooled, "mSessionId", Id);
            S.Pooled.Available = true;
            var Pool = LsAgConnectionPool20.GetInstance;
            ((List<InternalConnection>)Member(Pool, "mConnections")).Add(S.Pooled);
            return S;
        }

        public void Stop()
        {
            // The pool taken in Start is handed back without the test's session in it.
            lock (LsAgConnectionPool20.locker)
            {
                var Pool = (LsAgConnectionPool20)typeof(LsAgConnectionPool20).GetField("_Instance", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null);
                ((List<InternalConnection>)Member(Pool, "mConnections")).Remove(Pooled);
                Pool.Shutdown();
            }
            try { SqlRun(SERVER, "DROP DATABASE IF EXISTS " + Database); } catch { }
            using (var Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY))
                foreach (var Item in mSaved)
                    if (Item.Value == null) Key.DeleteValue(Item.Key, false); else Key.SetValue(Item.Key, Item.Value);
            try { Directory.Delete(mDir, true); } catch { }
        }
    }
}
