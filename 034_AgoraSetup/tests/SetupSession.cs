using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Agora.Engine;
using Agora.Gateway.Tests;
using NUnit.Framework;

namespace Agora.Setup.Tests
{
    /// <summary>
    /// The setup facade behind the engine's licence gate: 018's test helper LocalSession starts a
    /// local gateway session as a passed key check leaves it (the check itself stays closed); the
    /// facade is built by its own constructor and then holds that session where its SessionStart
    /// would have put it; the super user (made as the install leaves it) logs on through the
    /// facade.
    /// </summary>
    public static class SetupSession
    {
        private static LocalSession Last;
        private static Timer Answering;
        private static string TempMade, LicenceLink;

        [System.Runtime.InteropServices.DllImport("libc")]
        private static extern int symlink(string Target, string Link);

        [System.Runtime.InteropServices.DllImport("libc")]
        private static extern int unlink(string Path);

        /// <summary>The first commit's fixtures' session start: the session of the fixture before ends here,
        /// the last one at the end of the run (SetupSessionEnd). What their server held beside the super
        /// user stands: the second product "ss4" (ProductPrepare) and the remote-security group and user
        /// "guest". Their calls go to the setup straight, so while the fixture runs a timer on its thread
        /// closes the message boxes and dialogs that come up (their texts go to the session's Messages); and
        /// the folder c:\temp that their licence-file tests write to stands.</summary>
        public static SetupMain Open()
        {
            Close();
            ProductPrepare();
            var App = Started(out Last);
            var S = Last;
            // The remote-security group and user "guest" as the administrator (system, no password) makes them:
            // the gateway keeps a remote user's password protected under the administrator's key.
            Assert.AreEqual("", S.Dismissing(() =>
            {
                string e = "";
                var Protect = S.Client.RemoteSecurity.GetType().GetMethod("_DataProtect", BindingFlags.NonPublic | BindingFlags.Instance);
                var Group = new csDtoUserRemoteSecGroupItem { Code = "guest", Description = "Guest", Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem };
                var User = new csDtoUserRemoteSecItem { Code = "guest", Password = (string)Protect.Invoke(S.Client.RemoteSecurity, new object[] { "guest", "", "" }), GroupCode = "guest" };
                var Remote = S.Client.LocalClient.DTO.User.RemoteSecurity;
                if (Remote.GroupCreate(ref Group, ref e)) Remote.Create(ref User, ref e);
                return e;
            }), string.Join(" / ", S.Messages));
            // c:\temp: Mono's MONO_IOMAP writes c:\temp\serial.lic as c:/temp/serial.lic below the working
            // directory, but looks for it (File.Exists, File.Delete) under its name as it stands; a link under
            // that name leads there.
            string Temp = Path.Combine(Environment.CurrentDirectory, "c:", "temp");
            if (!Directory.Exists(Temp))
            {
                Directory.CreateDirectory(Temp);
                TempMade = Path.Combine(Environment.CurrentDirectory, "c:");
            }
            LicenceLink = Path.Combine(Environment.CurrentDirectory, @"c:\temp\serial.lic");
            if (!File.Exists(LicenceLink)) symlink(Path.Combine(Temp, "serial.lic"), LicenceLink);
            Answering = new Timer { Interval = 200 };
            Answering.Tick += delegate
            {
                foreach (Form F in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (!F.Visible || !F.Modal && F.GetType().Name != "MessageBoxForm") continue;
                    var Text = F.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                    S.Messages.Add(F.Text + ": " + (Text == null ? F.GetType().Name : (string)Text.GetValue(F)));
                    F.Close();
                }
            };
            Answering.Start();
            return App;
        }

        public static void Close()
        {
            if (Answering != null) Answering.Dispose();
            Answering = null;
            if (Last != null) Last.Stop();
            Last = null;
            if (TempMade != null && Directory.Exists(TempMade)) Directory.Delete(TempMade, true);
            TempMade = null;
            if (LicenceLink != null) unlink(LicenceLink);
            LicenceLink = null;
            if (ProductDir == null) return;
            using (var Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(REG_KEY))
            {
                if (JetSaved == null) Key.DeleteValue("JetWorkFileDir", false); else Key.SetValue("JetWorkFileDir", JetSaved);
            }
            try { LocalSession.SqlRun(LocalSession.SERVER, "DROP DATABASE IF EXISTS " + ProductDatabase); } catch { }
            Directory.Delete(ProductDir, true);
            ProductDir = null;
        }

        private const string REG_KEY = @"Software\Vision\LsAgEg10";
        private static string ProductDir, ProductDatabase;
        private static object JetSaved;

        /// <summary>
        /// The second product "ss4" that the first commit's fixtures expect beside Vision, as a DataLink
        /// install leaves it: its product definition file (ss4.PRO, in the layout the engine's
        /// ConnectSettingsLoad reads) in a DataLink folder under the engine's settings folder
        /// (HKLM JetWorkFileDir), and its database, with one table, on the MariaDB server. It has no
        /// module file, so the engine gives it its one default module, 1.
        /// </summary>
        private static void ProductPrepare()
        {
            ProductDatabase = "AGORA_SETUP_SS4_" + Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper();
            LocalSession.SqlRun(LocalSession.SERVER, "CREATE DATABASE " + ProductDatabase);
            LocalSession.SqlRun(LocalSession.SERVER + ";Database=" + ProductDatabase, "CREATE TABLE CA (CODE VARCHAR(10) NOT NULL PRIMARY KEY, NAME VARCHAR(60) NOT NULL DEFAULT '')");
            ProductDir = Path.Combine(Path.GetTempPath(), "agora_setup_" + Guid.NewGuid().ToString("N"));
            string DataLink = Path.Combine(ProductDir, "LsAlchemy", "SS4");
            Directory.CreateDirectory(DataLink);
            using (var W = new BinaryWriter(File.Create(Path.Combine(DataLink, "ss4.PRO"))))
            {
                Action<string> Text = t => { W.Write((short)t.Length); W.Write(t.ToCharArray()); };
                Text("RENVEREX ALCHEMY PRODUCT DEF"); Text("1"); W.Write((short)0);
                Text("ss4"); Text("SS4"); Text("1"); Text("MYSQL"); W.Write(4); Text(""); W.Write(3);
                Text(LocalSession.SERVER + ";Database=" + ProductDatabase); Text(ProductDatabase); Text("agora"); Text("");
                W.Write(0); Text(""); W.Write(DateTime.Now.ToOADate());
                for (int i = 0; i < 8; i++) Text("");
                W.Write(DateTime.Now.ToOADate()); W.Write(0);
                W.Write(0); W.Write(0); W.Write((short)0);
                for (int i = 0; i < 20; i++) W.Write((short)0);
            }
            using (var Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(REG_KEY))
            {
                JetSaved = Key.GetValue("JetWorkFileDir");
                Key.SetValue("JetWorkFileDir", ProductDir + "/");
                Key.Flush();
            }
        }

        public static SetupMain Open(out LocalSession Session)
        {
            Close();
            string err = "";
            var App = Started(out Session);
            var S = Session;
            var Result = S.Dismissing(() => App.logon("system", "", ref err));
            Assert.AreEqual(csDtoUser.LS_USER_VALIDATE.OK, Result, err + " / " + string.Join(" / ", S.Messages));
            return App;
        }

        /// <summary>The facade with its session started, as its SessionStart leaves it: no one logged on.</summary>
        private static SetupMain Started(out LocalSession Session)
        {
            string err = "";
            var S = LocalSession.Start();
            Session = S;
            // The super user as the install leaves it: the administrator profile, no password.
            S.Dismissing(() => S.Client.LocalClient.Engine.User.Create(csEngineConstants.LE_USER_NAME_SUPERUSER, "System", "", csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, false, 0, "", 0, false, false));
            // The administrators' security view that the first commit's SecurityViewTests expect on their server.
            Assert.AreEqual("", S.Dismissing(() => { var View = new csDtoSecurityViewItem { Code = " administrator", IsAdmin = true }; string e = ""; S.Client.SecurityView.Create(ref View, ref e); return e; }));
            var App = new SetupMain(ref err);
            Assert.AreEqual("", err);
            App.oAgora = S.Client;
            App.oCulture = S.Client.Culture;
            App.oLibrary = S.Client.Library;
            App.oUtilities = new Utilities(S.Client, S.Client.Library);
            App.url = "LocalClient";
            return App;
        }
    }
}

/// <summary>Ends the last session that the first commit's fixtures opened.</summary>
[SetUpFixture]
public class SetupSessionEnd
{
    [OneTimeTearDown]
    public void End()
    {
        Agora.Setup.Tests.SetupSession.Close();
    }
}
