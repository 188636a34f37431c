using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Agora.Engine;
using Agora.Gateway.Tests;
using NUnit.Framework;

namespace Agora.Setup.Tests
{
    /// <summary>
    /// The setup's logs list of the users' logons, as the engine writes them in this install (user logging on,
    /// no serialisation: the key and serial checks stay closed). A logon through the engine's own user logon
    /// (User.LogonSilient, which its desktop clients such as the Vision Excel add-in call; the session of
    /// LocalSession is Vision XL's) is written and listed; the gateway's logon writes one only for Report Desk
    /// and the query services of a serialised install.
    /// </summary>
    [TestFixture]
    public class LogonLoggingTests
    {
        private const BindingFlags ANY = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;

        private static string[] Entries(SetupMain App, LocalSession Session)
        {
            string err = "";
            var Log = App.getLoggingObject(ref err);
            Log.setLoggingListChanged();
            var List = Session.Dismissing(() => Log.getLoggingList(ref err));
            Assert.AreEqual("", err);
            return List.Select(i => i.Code.Split(':').Last() + " " + i.DataText2).ToArray();
        }

        [Test]
        public void TheLogsPanelListsAUsersLogon()
        {
            LocalSession Session;
            var App = SetupSession.Open(out Session);
            try
            {
                string m = "";
                var User = Session.Client.LocalClient.Engine.User;
                Assert.AreEqual(csEngineConstants.LS_USER_LOGON.IS_OK, Session.Dismissing(() => User.LogonSilient("ANNA", "secret1", 1, false, false, false, ref m)), m);

                // The setup's Logging Details panel, as its tree node (013's SetupTreeItem) shows it: it loads the
                // list when it is shown and fills its rows on the window's thread.
                string err = "";
                var Panel = new ctlLoggingDetails(App.getLoggingObject(ref err), true);
                Assert.AreEqual("", err);
                var Rows = (ListView)typeof(ctlLoggingDetails).GetField("lvLogDetails", ANY).GetValue(Panel);
                using (var Window = new Form())
                {
                    Window.Controls.Add(Panel);
                    Session.Dismissing(() => { Window.Show(); return 0; });
                    var Until = DateTime.Now.AddSeconds(20);
                    while (Rows.Items.Count == 0 && DateTime.Now < Until) { Application.DoEvents(); System.Threading.Thread.Sleep(50); }
                    // date, session, user, type, description, computer, application
                    var Logon = Rows.Items.Cast<ListViewItem>().Where(r => r.SubItems[3].Text == "Logon").ToList();
                    Assert.AreEqual(1, Logon.Count, string.Join(" / ", Rows.Items.Cast<ListViewItem>().Select(r => r.SubItems[2].Text + " " + r.SubItems[3].Text)));
                    Assert.AreEqual("ANNA / Admin", Logon[0].SubItems[2].Text);
                    Assert.AreEqual("Vision XL", Logon[0].SubItems[6].Text);
                    Assert.AreEqual(((Label)typeof(ctlLoggingDetails).GetField("lblLogon", ANY).GetValue(Panel)).BackColor, Logon[0].BackColor);
                }
            }
            finally
            {
                Session.Stop();
            }
        }

        [Test]
        public void FailedLogonsAreListedFromTheAttemptLimitOn()
        {
            LocalSession Session;
            var App = SetupSession.Open(out Session);
            try
            {
                string m = "";
                var User = Session.Client.LocalClient.Engine.User;
                Assert.AreEqual(csEngineConstants.LS_USER_LOGON.IS_PASSWORD_INVALID, Session.Dismissing(() => User.LogonSilient("ANNA", "wrong", 3, false, false, false, ref m)), m);
                Assert.That(Entries(App, Session), Has.None.StartsWith("PWD "));
                Assert.AreEqual(csEngineConstants.LS_USER_LOGON.IS_TOO_MANY_ATTEMPTS, Session.Dismissing(() => User.LogonSilient("ANNA", "wrong", 4, false, false, false, ref m)), m);
                // a user name that no user has, at the limit too: each failed logon is an entry of its own
                Assert.AreEqual(csEngineConstants.LS_USER_LOGON.IS_TOO_MANY_ATTEMPTS, Session.Dismissing(() => User.LogonSilient("NOBODY", "", 4, false, false, false, ref m)), m);
                var List = Entries(App, Session);
                Assert.That(List.Where(e => e.StartsWith("PWD ")), Is.EquivalentTo(new[] { "PWD ANNA", "PWD NOBODY" }));
                Assert.That(List, Has.None.StartsWith("IN "));
            }
            finally
            {
                Session.Stop();
            }
        }
    }
}
