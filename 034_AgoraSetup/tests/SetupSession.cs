using System;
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

        /// <summary>The first commit's fixtures' session start: the session of the fixture before ends here,
        /// the last one at the end of the run (SetupSessionEnd).</summary>
        public static SetupMain Open()
        {
            Close();
            return Started(out Last);
        }

        public static void Close()
        {
            if (Last != null) Last.Stop();
            Last = null;
        }

        public static SetupMain Open(out LocalSession Session)
        {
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
