using Agora.Engine;
using Agora.Gateway.Tests;
using NUnit.Framework;

namespace Agora.Setup.Tests
{
    /// <summary>The setup's user configuration as its administrator uses it, behind the licence gate.</summary>
    [TestFixture]
    public class UserAdminTests
    {
        [Test]
        public void AUserOfAProfileMappedToTheSecondProductIsAddedAndLogsOn()
        {
            var App = SetupSession.Open();
            var S = SetupSession.Current;
            string err = "";
            S.Dismissing(() => App.logon("system", "", ref err));
            var Config = App.getUserConfigurationObject(ref err);
            Assert.AreEqual("", err);
            // The Guest profile maps product ss4 to a user of it (SetupSession.Open).
            var Item = new csDtoUserAdminItem
            {
                Code = "KARL",
                Description = "Karl",
                Password = new csDtoUserAdminPassword { Password = "karlpw9" },
                IntegratedSecurity = new csDtoUserAdminIntegratedSecurity { Item = new csDtoUserAdminIntegratedSecurityItem[0] },
                ProductMapping = Config.getUserMappingListProfile("guest", ref err),
                Profile = Config.getUserAdminProfileItem("guest", ref err)
            };
            Assert.AreEqual("", err);
            Assert.IsTrue(System.Array.Exists(Item.ProductMapping.Item, m => m.Code.ToUpper() == "SS4" && m.Details.UserID == "ss4.guest"));
            // The logon's user cache was read at the administrator's logon; a user's change is stamped to the
            // second, and the cache reads the users again when the stamp differs from the one it read.
            System.Threading.Thread.Sleep(1100);
            var Reloaded = new System.Threading.ManualResetEvent(false);
            Config.userListChanged += delegate { Reloaded.Set(); };
            S.Dismissing(() => { Config.addUser(Item, ref err); return 0; });
            Assert.AreEqual("", err, string.Join(" / ", S.Messages));
            // addUser then reloads the setup's user list on a thread of its own, through this same engine
            // (userListChanged when it is done): the session goes on once it is done, as the engine serves one
            // caller at a time (the logons below would otherwise share its current user and readers).
            Assert.IsTrue(S.Dismissing(() => { for (int i = 0; i < 600 && !Reloaded.WaitOne(100); i++) System.Windows.Forms.Application.DoEvents(); return Reloaded.WaitOne(0); }), "The setup's user list was not reloaded");
            // The administrator logs off (the setup's logoff would end the session too).
            string Message = "", Developer = "";
            Assert.IsTrue(S.Client.Users.Logoff("system", ref Message, ref Developer), Message);
            Assert.AreEqual(csDtoUser.LS_USER_VALIDATE.PASSWORD_IS_INVALID, S.Dismissing(() => S.Client.Users.Logon("KARL", "karlpw8", csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, ref Message, ref Developer)), Message);
            Assert.AreEqual(csDtoUser.LS_USER_VALIDATE.OK, S.Dismissing(() => S.Client.Users.Logon("KARL", "karlpw9", csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, ref Message, ref Developer)), Message + " / " + string.Join(" / ", S.Messages));
        }
    }
}
