/*
 * Tests sign-on through the security service, using in-process users and a Global.config that
 * points at the folder holding the service's libraries. GlobalConfig writes that file on
 * construction and removes the whole folder tree on Dispose, so each test wraps its sign-ons in a
 * using block. AddUser registers users, with an optional Vision user property, in the process-wide
 * GlobalUsers instance, so users added by one test remain for the other. Each wrapper call sets
 * the result that getResult then reports.
 */
using System;
using System.IO;
using LansaRio.Security.Common;
using NUnit.Framework;

namespace Agora.GlobalSecurity.Authentication.Tests
{
    /// <summary>
    /// Sign-on through the security service: Global.config names this folder, where the service's
    /// client and common libraries stand; its users are those of the service in this process.
    /// </summary>
    [TestFixture]
    public class GlobalSignOnTests
    {
        string configDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "LansaRio", "Security");

        /// <summary>Writes Global.config naming the folder of the libraries; Dispose removes it.</summary>
        public sealed class GlobalConfig : IDisposable
        {
            /// <summary>
            /// The root above Security; Dispose deletes it with everything beneath.
            /// </summary>
            readonly string dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "LansaRio");

            public GlobalConfig()
            {
                Directory.CreateDirectory(Path.Combine(dir, "Security"));
                // The folder of the assembly defining GlobalUsers, so the service's libraries are
                // found in the test output.
                string plugins = Path.GetDirectoryName(typeof(GlobalUsers).Assembly.Location);
                File.WriteAllText(Path.Combine(dir, "Security", "Global.config"), "<config><plugindir>" + plugins + "\\</plugindir></config>");
            }

            public void Dispose()
            {
                Directory.Delete(dir, true);
            }
        }

        /// <summary>A user of the security service, with its Vision user where one is given.</summary>
        public static User AddUser(string name, string password, string visionUser)
        {
            // Each user gets a new SecurityId.
            User user = new User(new SecurityId(), name);
            if (visionUser != null)
                user.Properties["vision.user.userID"].Value = visionUser;
            // Stored in the shared singleton, so the user stays registered for the rest of the
            // process.
            GlobalUsers.Instance.AddUser(user, password);
            return user;
        }

        [Test]
        public void SignOnWithPasswordGivesTheMappedVisionUser()
        {
            // Skipped when a real configuration folder exists, so it is not overwritten or
            // deleted.
            Assume.That(Directory.Exists(configDir), Is.False, "a security service is installed here");
            AddUser("Eva", "eva-pw", "EVA");
            AddUser("nils", "nils-pw", null);
            using (new GlobalConfig())
            {
                Authentication auth = new Authentication();
                Assert.IsTrue(auth.usingGlobalSecurity());
                // The stored name is capitalised while the sign-on uses lower case, so name
                // matching ignores case.
                Assert.AreEqual("EVA", auth.getVisionUser("eva", "eva-pw"));
                Assert.AreEqual((int)RETURNSTATE.LOGON_SUCCESS, auth.getResult());

                Assert.AreEqual("", auth.getVisionUser("eva", "wrong"));
                Assert.AreEqual((int)RETURNSTATE.LOGON_FAILED, auth.getResult());
                // An unknown name and a wrong password both return "" with LOGON_FAILED.
                Assert.AreEqual("", auth.getVisionUser("nobody", "eva-pw"));
                Assert.AreEqual((int)RETURNSTATE.LOGON_FAILED, auth.getResult());

                // signed on, but no Vision user kept for it
                Assert.AreEqual("", auth.getVisionUser("nils", "nils-pw"));
                Assert.AreEqual((int)RETURNSTATE.LOGON_NOTMAPPED, auth.getResult());
            }
        }

        [Test]
        public void AutomaticSignOnOfTheWindowsUserGivesVisionUserAdminAndLanguage()
        {
            Assume.That(Directory.Exists(configDir), Is.False, "a security service is installed here");
            using (new GlobalConfig())
            {
                Authentication auth = new Authentication();
                // the Windows user is not one of the service's: silent sign-on fails, a form would be cancelled
                Assert.AreEqual("", auth.getVisionUser(true));
                Assert.AreEqual((int)RETURNSTATE.LOGON_FAILED, auth.getResult());
                Assert.AreEqual("", auth.getVisionUser(false));
                Assert.AreEqual((int)RETURNSTATE.LOGON_CANCELLED, auth.getResult());

                // With automatic sign-on the password is not checked; only the Windows user name
                // must be registered.
                User me = AddUser(Environment.UserName, "unused", "ME");
                Assert.AreEqual("ME", auth.getVisionUser(true));
                // Not an admin yet, because the user belongs to no admin group.
                Assert.IsFalse(auth.isUserAdmin());
                Assert.AreEqual((int)RETURNSTATE.LOGON_SUCCESS, auth.getResult());
                Assert.AreEqual("", auth.currentUserLanguageKey());
                // A user without a preferred language gives "" and changes the result to
                // LOGON_NOTMAPPED, even after a successful sign-on.
                Assert.AreEqual((int)RETURNSTATE.LOGON_NOTMAPPED, auth.getResult());

                GlobalUserGroups.Instance.UserGroups[GlobalUserGroups.USER_ADMIN_GROUP_GUID].Add(me);
                me.Properties["core.preferedlanguage"].Value = "sv";
                // Group membership and the language property set after sign-on are both seen, so
                // the wrapper reads them when asked.
                Assert.IsTrue(auth.isUserAdmin());
                Assert.AreEqual("sv", auth.currentUserLanguageKey());
                Assert.AreEqual((int)RETURNSTATE.LOGON_SUCCESS, auth.getResult());
            }
        }
    }
}
