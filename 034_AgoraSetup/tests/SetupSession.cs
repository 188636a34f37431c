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
        public static SetupMain Open(out LocalSession Session)
        {
            string err = "";
            var S = LocalSession.Start();
            Session = S;
            // The super user as the install leaves it: the administrator profile, no password.
            S.Dismissing(() => S.Client.LocalClient.Engine.User.Create(csEngineConstants.LE_USER_NAME_SUPERUSER, "System", "", csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, false, 0, "", 0, false, false));
            var App = new SetupMain(ref err);
            Assert.AreEqual("", err);
            App.oAgora = S.Client;
            App.oCulture = S.Client.Culture;
            App.oLibrary = S.Client.Library;
            App.oUtilities = new Utilities(S.Client, S.Client.Library);
            App.url = "LocalClient";
            var Result = S.Dismissing(() => App.logon("system", "", ref err));
            Assert.AreEqual(csDtoUser.LS_USER_VALIDATE.OK, Result, err + " / " + string.Join(" / ", S.Messages));
            return App;
        }
    }
}
