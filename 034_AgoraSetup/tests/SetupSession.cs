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
        /// user stands: the second product "ss4" as a DataLink install leaves it (LocalSession.ProductPrepare)
        /// and the remote-security group and user "guest". Their calls go to the setup straight, so while the fixture runs a timer on its thread
        /// closes the message boxes and dialogs that come up (their texts go to the session's Messages); and
        /// the folder c:\temp that their licence-file tests write to stands.</summary>
        public static SetupMain Open()
        {
            Close();
            var App = Started(out Last, "ss4");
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
            // The engine's guest user (User.GuestUser) under the Guest profile, and that profile mapped to the
            // second product with a user of it (a row of [VISION.SYSUSERS]), as the super user keeps them.
            Assert.AreEqual("", S.Dismissing(() =>
            {
                string m = "", d = "";
                var User = S.Client.LocalClient.Engine.User;
                User.Create(User.GuestUser, "Guest", "", csEngineConstants.LE_USER_PROFILE_CODE_GUEST, false, 0, "", 0, false, false);
                if (S.Client.Users.Logon("system", "", csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_ONLY, 0, ref m, ref d) != csDtoUser.LS_USER_VALIDATE.OK) return m;
                var Profile = S.Client.UserProfile.Find(csEngineConstants.LE_USER_PROFILE_CODE_GUEST);
                var Product = Profile.Settings.Products.Item.First(p => p.Code.ToUpper() == "SS4");
                Product.Mapping.UserCode = "ss4.guest";
                Product.Mapping.UserName = "Guest of ss4";
                if (!S.Client.UserProfile.Update(ref Profile, ref m)) return m;
                S.Client.Users.Logoff("system", ref m, ref d);
                return "";
            }), string.Join(" / ", S.Messages));
            // c:\temp: Mono's MONO_IOMAP writes c:\temp\serial.lic as c:/temp/serial.lic below the working
            // directory, but looks for it (File.Exists, File.Delete) under its name as it stands; a link under
            // that name leads there. (File.Exists finds that file through the folder too, so whether a link
            // stands is not asked: one that an aborted run left goes first.)
            string Temp = Path.Combine(Environment.CurrentDirectory, "c:", "temp");
            if (!Directory.Exists(Temp))
            {
                Directory.CreateDirectory(Temp);
                TempMade = Path.Combine(Environment.CurrentDirectory, "c:");
            }
            LicenceLink = Path.Combine(Environment.CurrentDirectory, @"c:\temp\serial.lic");
            unlink(LicenceLink);
            symlink(Path.Combine(Temp, "serial.lic"), LicenceLink);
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

        /// <summary>The session of the last Open.</summary>
        public static LocalSession Current { get { return Last; } }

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
        }

        public static SetupMain Open(out LocalSession Session, string Product = null)
        {
            Close();
            string err = "";
            var App = Started(out Session, Product);
            var S = Session;
            var Result = S.Dismissing(() => App.logon("system", "", ref err));
            Assert.AreEqual(csDtoUser.LS_USER_VALIDATE.OK, Result, err + " / " + string.Join(" / ", S.Messages));
            return App;
        }

        /// <summary>The facade with its session started, as its SessionStart leaves it: no one logged on.</summary>
        private static SetupMain Started(out LocalSession Session, string Product = null)
        {
            string err = "";
            var S = LocalSession.Start(Product);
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
