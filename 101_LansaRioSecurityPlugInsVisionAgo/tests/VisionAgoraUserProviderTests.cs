using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Agora.Gateway.Tests;
using Agora.Setup;
using Agora.Setup.Tests;
using LansaRio.Security.Common;
using LansaRio.Security.Common.PlugIn;
using NUnit.Framework;

namespace LansaRio.Security.PlugIns.VisionAgora.Tests
{
    /// <summary>
    /// The provider as the security service loads it: its group and settings pages, and the user
    /// page mapping a security user to an Agora user through the setup facade, which 034's
    /// SetupSession puts behind the engine's licence gate (a local session, the super user logged on).
    /// </summary>
    [TestFixture]
    public class VisionAgoraUserProviderTests
    {
        private static User NewUser(string name)
        {
            return new User(new SecurityId(), name);
        }

        [Test]
        public void ProviderRegistersTheVisionGroupAndItsSettingsPages()
        {
            var Provider = new VisionAgoraUserProvider();
            Assert.That(UserProviders.Instance.Providers, Does.Contain(Provider));
            var Groups = GlobalUserGroups.Instance.UserGroups;
            var Vision = Groups[VisionAgoraUserProvider.AGORA_PROFILE_GUID];
            Assert.AreEqual("Vision Users", Vision.Name);
            Assert.IsFalse(Vision.CanParent);
            // Only the Vision group gets the Vision group page.
            Assert.AreEqual(new[] { "Vision Users" }, Provider.GetGroupSettingsCategories(Vision).Select(c => c.Name).ToArray());
            Assert.IsEmpty(Provider.GetGroupSettingsCategories(Groups[GlobalUserGroups.USER_ADMIN_GROUP_GUID]));
            Assert.AreEqual("Vision", Provider.ResolveLocalisedResource("vision.vision"));

            // The user page is for members of the Vision group, editable only by user administrators.
            var Anna = NewUser("anna");
            var Page = Provider.GetUserSettingsCategories(Anna).Single();
            Assert.AreEqual("Vision", Page.Name);
            Assert.AreEqual(VisionAgoraUserProvider.AGORA_PROFILE_GUID, Page.RequiredUserGroup);
            var Panel = (Control)Page.EditPanel(Anna, new SecurityService(NewUser("clerk")), null);
            Assert.IsFalse(Panel.Enabled);
            var Admin = NewUser("admin");
            Groups[GlobalUserGroups.USER_ADMIN_GROUP_GUID].Add(Admin);
            var Editable = (Control)Provider.GetUserSettingsCategories(Anna).Single().EditPanel(Anna, new SecurityService(Admin), null);
            Assert.IsTrue(Editable.Enabled);
            Panel.Dispose();
            Editable.Dispose();
        }

        /// <summary>
        /// Opens the user page of a user mapped to ANNA, its setup facade on a local session; while
        /// it loads, the system-password dialog is answered with Password (null: cancelled) and
        /// message boxes are closed, their texts kept.
        /// </summary>
        private static void WithUserPage(string Password, Action<User, SecurityService, IUserSettingsCategory, ucUserEdit, List<string>> Check)
        {
            LocalSession Session;
            SetupMain App = SetupSession.Open(out Session);
            try
            {
                var Provider = new VisionAgoraUserProvider();
                var Admin = NewUser("admin");
                GlobalUserGroups.Instance.UserGroups[GlobalUserGroups.USER_ADMIN_GROUP_GUID].Add(Admin);
                var Service = new SecurityService(Admin);
                Provider.Initialize(Service);
                var Anna = NewUser("anna");
                Provider.AddIdentities(Anna);
                ((VisionAgoraUserIdentity)Anna.Identities[typeof(VisionAgoraUserIdentity)]).UserName = "ANNA";
                var Page = Provider.GetUserSettingsCategories(Anna).Single();
                var Panel = (ucUserEdit)Page.EditPanel(Anna, Service, null);
                // The page's facade is the one on the local session, logged on as a passed key check leaves it.
                typeof(ucUserEdit).GetField("_setup", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(Panel, App);
                var Messages = new List<string>();
                var Host = new Form();
                Host.Controls.Add(Panel);
                var Ticker = new Timer { Interval = 200 };
                Ticker.Tick += (s, e) =>
                {
                    foreach (Form F in Application.OpenForms.Cast<Form>().Where(f => f != Host).ToList())
                    {
                        if (F is frmSystemPassword && Password != null)
                        {
                            F.Controls.OfType<TextBox>().Single().Text = Password;
                            F.DialogResult = DialogResult.OK;
                        }
                        else
                        {
                            if (!(F is frmSystemPassword)) Messages.Add(F.Text);
                            F.Close();
                        }
                    }
                };
                Ticker.Start();
                try
                {
                    Host.Show();
                    Application.DoEvents();
                }
                finally
                {
                    Ticker.Stop();
                }
                Check(Anna, Service, Page, Panel, Messages);
                Host.Dispose();
            }
            finally
            {
                Session.Stop();
            }
        }

        private static ComboBox Users(Control Panel)
        {
            return (ComboBox)Panel.Controls.Find("cmbUserMap", true).Single();
        }

        [Test]
        public void UserPageMapsTheUserToAnAgoraUserOnceTheSystemPasswordIsGiven()
        {
            WithUserPage("", (Anna, Service, Page, Panel, Messages) =>
            {
                Assert.IsTrue(Panel.hasLoaded, string.Join(" / ", Messages));
                // The passed check is kept by the security service.
                Service.GlobalProps.Load(VisionAgoraGlobalSettings.PROP_AGORA_AUTH);
                Assert.AreEqual("YES", Service.GlobalProps[VisionAgoraGlobalSettings.PROP_AGORA_AUTH].Value);
                // The engine's users, the mapped one selected.
                var List = Users(Panel);
                Assert.That(List.Items.Cast<string>(), Does.Contain("ANNA").And.Contain("system"));
                Assert.AreEqual("ANNA", List.SelectedItem);
                List.SelectedItem = "system";
                Page.Update(Anna);
                Assert.AreEqual("system", ((VisionAgoraUserIdentity)Anna.Identities[typeof(VisionAgoraUserIdentity)]).UserName);
                // The blank entry clears the mapping.
                List.SelectedIndex = 0;
                Page.Update(Anna);
                Assert.AreEqual("", ((VisionAgoraUserIdentity)Anna.Identities[typeof(VisionAgoraUserIdentity)]).UserName);
            });
        }

        [Test]
        public void UserPageStaysClosedAndKeepsTheMappingWhenTheSystemPasswordIsWrongOrCancelled()
        {
            foreach (var Password in new[] { "wrong", null })
            {
                WithUserPage(Password, (Anna, Service, Page, Panel, Messages) =>
                {
                    Assert.IsFalse(Panel.hasLoaded);
                    Assert.AreEqual(1, Messages.Count, string.Join(" / ", Messages));
                    Service.GlobalProps.Load(VisionAgoraGlobalSettings.PROP_AGORA_AUTH);
                    Assert.AreNotEqual("YES", Service.GlobalProps[VisionAgoraGlobalSettings.PROP_AGORA_AUTH].Value);
                    Page.Update(Anna);
                    Assert.AreEqual("ANNA", ((VisionAgoraUserIdentity)Anna.Identities[typeof(VisionAgoraUserIdentity)]).UserName);
                });
            }
        }
    }
}
