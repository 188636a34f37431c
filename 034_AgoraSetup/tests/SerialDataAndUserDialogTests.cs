/*
 * Checks two things on one shared session: that VbDataReader's writers and readers round-trip a
 * boolean variant and an empty module array, and that the setup's user list, password, profile and
 * remote-group screens behave against a live engine. Start opens the setup facade once for the
 * fixture with the super user logged on, and Stop ends that session. Each dialog test takes its
 * object from the facade, drives the form or its private handler through reflection, and passes
 * engine-bound steps through Session.Dismissing, whose collected Messages go into the failure
 * texts. The two stream tests use no session at all.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Agora.Engine;
using Agora.Gateway.Tests;
using Agora.Setup.UserRemoteWrapper;
using NUnit.Framework;

namespace Agora.Setup.Tests
{
    /// <summary>Serial data reading and the user, password, profile and remote group dialogs, on one local engine session with the super user logged on.</summary>
    [TestFixture]
    public class SerialDataAndUserDialogTests
    {
        /// <summary>
        /// Flags for reaching the forms' private controls and click handlers by name.
        /// </summary>
        private const BindingFlags ANY = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
        private LocalSession Session;
        private SetupMain App;

        [OneTimeSetUp]
        public void Start()
        {
            // SetupSession.Open closes what SetupSession still holds, then starts this fixture's
            // own session and logs the super user on; the fixture keeps that session until Stop.
            App = SetupSession.Open(out Session);
        }

        [OneTimeTearDown]
        public void Stop()
        {
            // Session stays null when the session could not be started, so this guard keeps
            // teardown from throwing on top of that first failure.
            if (Session != null) Session.Stop();
        }

        [Test]
        public void ABooleanVariantReadsBackWithTheFieldAfterIt()
        {
            // A boolean variant followed by an int: readVariant must consume exactly the variant's
            // own bytes, or readInt would start in the wrong place and not return 42.
            var Stream = new MemoryStream();
            var Writer = new BinaryWriter(Stream);
            VbDataReader.writeVariant(true, Writer);
            VbDataReader.write(42, Writer);
            Stream.Position = 0;
            var Reader = new BinaryReader(Stream);
            Assert.AreEqual(true, VbDataReader.readVariant(Reader));
            Assert.AreEqual(42, VbDataReader.readInt(Reader));
        }

        [Test]
        public void ModulesWithAnEmptyItemArrayReadAsNoItems()
        {
            // A module record built by hand: a short, array bounds of -1 and -1, an int, two empty
            // strings, a date and then a run of empty variants; readObject must turn those bounds
            // into an item array of length 0.
            var Stream = new MemoryStream();
            var Writer = new BinaryWriter(Stream);
            VbDataReader.write((short)0, Writer);
            VbDataReader.writeArrayBounds(-1, -1, Writer);
            VbDataReader.write(0, Writer);
            VbDataReader.writeString("", Writer);
            VbDataReader.writeString("", Writer);
            VbDataReader.writeDate(DateTime.Today, Writer);
            for (int i = 0; i < 200; i++) VbDataReader.writeVariant(null, Writer);
            Stream.Position = 0;
            Assert.AreEqual(0, LsSerialModules.readObject(new BinaryReader(Stream)).item.Length);
        }

        [Test]
        public void TheUserListShowsEachUsersDescriptionAndProfileUnderTheirHeaders()
        {
            string err = "";
            // The facade reports through err, which stays empty when the object is made.
            var Config = App.getUserConfigurationObject(ref err);
            Assert.AreEqual("", err);
            using (var Screen = new frmUserConfiguration(Config, false))
            {
                // Showing the form fills its list, so the Show runs inside Dismissing, and the
                // messages it gathers explain an empty list in the assert below.
                Session.Dismissing(() => { Screen.Show(); return 0; });
                // lvUserList is private, so it is read by reflection.
                var List = (ListView)typeof(frmUserConfiguration).GetField("lvUserList", ANY).GetValue(Screen);
                Assert.That(List.Items.Count, Is.GreaterThan(0), string.Join(" / ", Session.Messages));
                foreach (ListViewItem Row in List.Items)
                {
                    // Each row's Tag holds its user item; the subitems must be code, description
                    // and profile code in that order, so swapped columns fail here.
                    var User = (csDtoUserAdminItem)Row.Tag;
                    Assert.That(Row.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text), Is.EqualTo(new[] { User.Code, User.Description, User.Profile.Code }));
                }
            }
        }

        [Test]
        public void AComplexPasswordNeedsThreeKindsOfCharacters()
        {
            // With IsComplex set, lower case and digits alone must leave the result at None;
            // adding an upper-case letter makes three kinds and gives OK.
            Assert.AreEqual(DialogResult.None, PasswordEditResult("abc123"), "lower case and digits only");
            Assert.AreEqual(DialogResult.OK, PasswordEditResult("abc123X"));
        }

        /// <summary>
        /// Fills a fresh password editor, fires its private OK handler with a null sender, and
        /// returns the result the handler left; None means the password was refused and the editor
        /// stays open.
        /// </summary>
        private DialogResult PasswordEditResult(string Password)
        {
            using (var Edit = new frmUserConfigurationPasswordEdit())
            {
                Edit.setCultureObject(App.oCulture);
                Edit.setPassword(new csDtoUserAdminPassword { Password = Password, IsComplex = true });
                Session.Dismissing(() => typeof(frmUserConfigurationPasswordEdit).GetMethod("cmdOK_Click", ANY).Invoke(Edit, new object[] { null, EventArgs.Empty }));
                return Edit.DialogResult;
            }
        }

        [Test]
        public void ANewProfileWithoutACodeKeepsItsEditorOpen()
        {
            string err = "";
            var Profiles = App.getUserProfileObject(ref err);
            Assert.AreEqual("", err);
            using (var Edit = new frmUserProfileEdit(false))
            {
                Edit.setUserProfilesObject(Profiles);
                Edit.setIsNew(true);
                // A new, empty profile item, so it carries no code.
                Edit.setUserProfile(new csDtoUserProfileItem());
                // The OK button sets the dialog's result before its click handler runs.
                Edit.DialogResult = DialogResult.OK;
                Session.Dismissing(() => typeof(frmUserProfileEdit).GetMethod("cmdOK_Click", ANY).Invoke(Edit, new object[] { null, EventArgs.Empty }));
                // The handler turns the preset OK into None, which keeps the editor open; without
                // the preset, this assert could not tell a refusal from no change at all.
                Assert.AreEqual(DialogResult.None, Edit.DialogResult);
            }
        }

        [Test]
        public void TheGroupDropDownOfOneSelectedRemoteUserListsTheGroups()
        {
            string err = "";
            var Remote = App.getRemoteUserObject(ref err);
            Assert.AreEqual("", err);
            // A group of this test's own gives the drop-down a known entry to find; nothing
            // removes it, so it stays on the fixture's session for the tests after it.
            var Group = new csDtoUserRemoteSecGroupItem { Code = "CLERKS", Description = "Clerks", Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem };
            Session.Dismissing(() => { Remote.createRemoteUserGroup(Group, ref err); return 0; });
            Assert.AreEqual("", err);
            // The property grid's context for one selected object holds that object itself.
            var User = new UserRemoteItemWrapper(new csDtoUserRemoteSecItem { Code = "clerk" }, Remote);
            // Selection supplies the wrapped remote user as its Instance, and the group codes come
            // back as strings.
            var Groups = Session.Dismissing(() => new UserRemoteGroupItemTypeConverter().GetStandardValues(new Selection(User)));
            Assert.That(Groups.Cast<string>(), Does.Contain("CLERKS"));
        }

        /// <summary>
        /// A minimal ITypeDescriptorContext: only Instance carries a value; there is no container,
        /// property descriptor or service, and a change is always allowed and then ignored.
        /// </summary>
        private class Selection : ITypeDescriptorContext
        {
            public Selection(object Instance) { this.Instance = Instance; }
            public object Instance { get; private set; }
            public IContainer Container { get { return null; } }
            public PropertyDescriptor PropertyDescriptor { get { return null; } }
            public bool OnComponentChanging() { return true; }
            public void OnComponentChanged() { }
            public object GetService(Type ServiceType) { return null; }
        }
    }
}
