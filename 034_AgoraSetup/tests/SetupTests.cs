/*
 * Drives the setup facade's jobs against a live local engine: user configuration, remote-security
 * groups, profiles, licence-file export and import, module serial checks, and the menu and main
 * control. Start opens one session with the super user logged on for the whole fixture and Stop
 * ends it, so what one test stores, such as the user BERT or a module's saved details, stays for
 * the tests after it. Each test takes its object from the facade with an err string that must come
 * back empty, and hands engine calls to Run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Agora.Engine;
using Agora.Gateway.Tests;
using NUnit.Framework;

namespace Agora.Setup.Tests
{
    /// <summary>The setup's jobs on one local engine session, the super user logged on.</summary>
    [TestFixture]
    public class SetupTests
    {
        private LocalSession Session;
        private SetupMain App;

        [OneTimeSetUp]
        public void Start()
        {
            // One session for every test of the fixture; SetupSession.Open first closes whatever
            // SetupSession still holds.
            App = SetupSession.Open(out Session);
        }

        [OneTimeTearDown]
        public void Stop()
        {
            // Session stays null when Start failed before it was set, and the guard keeps teardown
            // from adding a second error.
            if (Session != null) Session.Stop();
        }

        /// <summary>
        /// A shorthand for Session.Dismissing; calls that return nothing are wrapped to return 0
        /// because Dismissing takes a Func.
        /// </summary>
        private T Run<T>(Func<T> Work)
        {
            return Session.Dismissing(Work);
        }

        [Test]
        public void UserConfigurationAddsAUserThatTheEngineThenLists()
        {
            string err = "";
            var Config = App.getUserConfigurationObject(ref err);
            Assert.AreEqual("", err);
            var User = new csDtoUserAdminItem { Code = "BERT", Description = "Bert Builder", Password = new csDtoUserAdminPassword() };
            // The product mapping and the profile both come from the guest profile through the
            // configuration object.
            User.ProductMapping = Run(() => Config.getUserMappingListProfile("guest", ref err));
            // An empty integrated-security array, not null, so the user item is complete when it
            // is added.
            User.IntegratedSecurity = new csDtoUserAdminIntegratedSecurity { Item = new csDtoUserAdminIntegratedSecurityItem[0] };
            User.Profile = Run(() => Config.getUserAdminProfileItem("guest", ref err));
            Run(() => { Config.addUser(User, ref err); return 0; });
            Assert.AreEqual("", err, string.Join(" / ", Session.Messages));
            // The user list is fetched again after the add, so BERT must come back from the
            // engine's list.
            Assert.That(Run(() => Config.getUserListAdminResync(ref err)).Select(u => u.Code), Does.Contain("BERT"), err);
            // A second user of the same code is refused.
            Run(() => { Config.addUser(User, ref err); return 0; });
            // err was empty after the first add, so any text here comes from the refusal of the
            // duplicate.
            Assert.AreNotEqual("", err);
        }

        [Test]
        public void RemoteSecurityGroupIsCreatedListedAndRemovedThroughTheEngine()
        {
            string err = "";
            var Remote = App.getRemoteUserObject(ref err);
            Assert.AreEqual("", err);
            var Group = new csDtoUserRemoteSecGroupItem { Code = "SALES", Description = "Sales team", Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem };
            Run(() => { Remote.createRemoteUserGroup(Group, ref err); return 0; });
            Assert.AreEqual("", err);
            // The group must show in the list and read back by its code with the description it
            // was given.
            Assert.That(Run(() => Remote.getRemoteGroupList(ref err)).Select(g => g.Code), Does.Contain("SALES"));
            Assert.AreEqual("Sales team", Run(() => Remote.getRemoteGroup("SALES", ref err)).Description);
            // A second group of the same code is refused.
            Run(() => { Remote.createRemoteUserGroup(Group, ref err); return 0; });
            Assert.That(err, Does.Contain("already exists"));
            // err is reset so that a failure in the removal is not hidden behind the earlier
            // refusal text.
            err = "";
            Run(() => { Remote.removeRemoteGroup("SALES", ref err); return 0; });
            Assert.AreEqual("", err);
            // A null list is taken as empty, so the check holds either way.
            Assert.That((Run(() => Remote.getRemoteGroupList(ref err)) ?? new csDtoUserRemoteSecGroupItem[0]).Select(g => g.Code), Does.Not.Contain("SALES"));
        }

        [Test]
        public void ProfilesAreTheEnginesProfiles()
        {
            string err = "";
            var Profiles = App.getUserProfileObject(ref err);
            Assert.AreEqual("", err);
            var List = Run(() => Profiles.getProfileListResync(ref err));
            Assert.AreEqual("", err);
            Assert.That(List.Select(p => p.Code), Does.Contain(csEngineConstants.LE_USER_PROFILE_CODE_ADMIN));
            // A single profile looked up by its code must give that same code back.
            Assert.AreEqual(csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, Profiles.getProfile(csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, ref err).Code);
        }

        [Test]
        public void LicenceFileExportOfTheEnginesModulesReadsBack()
        {
            string err = "";
            var Serial = App.getSerialisationObject(ref err);
            Assert.AreEqual("", err);
            var Module = Serial.getProductModule("Vision", 1, ref err);
            Assert.AreEqual("", err);
            // A file name unique to each run keeps runs apart; the finally below deletes the file.
            string File_ = Path.Combine(Path.GetTempPath(), "agora_setup_" + Guid.NewGuid().ToString("N") + "_LSS.Lic");
            try
            {
                // The engine's modules are written with password pw and restriction tester, and
                // SerialisationFile then reads the file on its own, apart from the engine.
                Run(() => { Serial.writeSerialisationToDisk(File_, "pw", "tester", ref err); return 0; });
                Assert.AreEqual("", err);
                var Reader = new SerialisationFile(App.oCulture);
                Reader.readFile(File_, ref err);
                Assert.AreEqual("", err);
                var Back = Reader.getData();
                // The header's type tag, password and restriction must all read back as they were
                // written.
                Assert.AreEqual(SerialisationFile.LS_SERIAL_FILE_HEADER_TAG, Back.fileHeader.fileType);
                Assert.AreEqual("pw", Back.fileHeader.password);
                Assert.AreEqual("tester", Back.fileHeader.restrictToDomainOrUser);
                Assert.AreEqual(99, Back.dataHeader2.dataType);
                var Read = Back.details.item.Single(i => i.productCode == "Vision");
                Assert.AreEqual(Module.ModuleId, Read.moduleID);
                Assert.AreEqual(Module.SerialKey, Read.serialKey);
                // Dates go as VB dates (OLE automation), where an unset date is day 0.
                Assert.AreEqual(Module.ExpiryDate.ToOADate(), Read.expiryDate.ToOADate());
                // One application slot's user maximum is checked as a sample of the
                // per-application values.
                Assert.AreEqual(Module.Application[18].UserMax, Read.userMax[18]);
            }
            finally
            {
                // The file goes even when an assert fails; the missing-file check below relies on
                // its being gone.
                File.Delete(File_);
            }
            // A missing file is reported and leaves nothing read.
            var Missing = new SerialisationFile(App.oCulture);
            Missing.readFile(File_, ref err);
            Assert.AreNotEqual("", err);
            // After the failed read getData gives null, so nothing half-read is left behind.
            Assert.IsNull(Missing.getData());
        }

        [Test]
        public void LicenceFileImportPutsTheExportedSerialDetailsBackIntoTheEngine()
        {
            string err = "";
            var Serial = App.getSerialisationObject(ref err);
            var Module = Serial.getProductModule("Vision", 1, ref err);
            Assert.AreEqual("", err);
            // Details without a serial key (the engine then runs the product as it stands, in demo mode).
            Module.Licensee = "Alder Trading";
            Module.SoftwareSupplier = "Birch Software";
            Module.ExpiryDate = new DateTime(2030, 6, 30);
            // The details are saved and read back at once through the same object to confirm the
            // engine took them.
            Run(() => { Serial.saveModuleSerialisation(Module, ref err); return 0; });
            Assert.AreEqual("", err, string.Join(" / ", Session.Messages));
            Assert.AreEqual("Alder Trading", Serial.getProductModule("Vision", 1, ref err).Licensee);
            string File_ = Path.Combine(Path.GetTempPath(), "agora_setup_" + Guid.NewGuid().ToString("N") + "_LSS.Lic");
            try
            {
                // The export, with no password and no restriction, holds the first details.
                Run(() => { Serial.writeSerialisationToDisk(File_, "", "", ref err); return 0; });
                Assert.AreEqual("", err);
                // The module is changed and saved again so that the engine differs from the file;
                // the import must undo this change.
                Module.Licensee = "Cedar Works";
                Module.ExpiryDate = new DateTime(2031, 1, 31);
                Run(() => { Serial.saveModuleSerialisation(Module, ref err); return 0; });
                Assert.AreEqual("Cedar Works", Serial.getProductModule("Vision", 1, ref err).Licensee);

                // The exported file is read back into the engine; the messages explain any error.
                Run(() => { Serial.readSerialisationFromDisk(File_, true, ref err); return 0; });
                Assert.AreEqual("", err, string.Join(" / ", Session.Messages));
            }
            finally
            {
                File.Delete(File_);
            }
            // As the engine reads its server register again.
            var Back = new Serialisation(App.oAgora, ref err).getProductModule("Vision", 1, ref err);
            Assert.AreEqual("Alder Trading", Back.Licensee);
            Assert.AreEqual("Birch Software", Back.SoftwareSupplier);
            Assert.AreEqual(new DateTime(2030, 6, 30), Back.ExpiryDate);
            Assert.IsFalse(Back.SerialKeyInvalid);
        }

        [Test]
        public void ModuleWithASerialKeyThatDoesNotFitItsDetailsIsRefused()
        {
            string err = "";
            var Serial = App.getSerialisationObject(ref err);
            var Module = Serial.getProductModule("Vision", 1, ref err);
            // The current licensee is kept to show that the refused save changed nothing.
            string Licensee = Module.Licensee;
            Module.Licensee = "Dogwood Ltd";
            Module.SerialKey = "NOT-A-KEY";
            Run(() => { Serial.saveModuleSerialisation(Module, ref err); return 0; });
            Assert.AreNotEqual("", err);
            // A fresh read must still give the old licensee and an empty key.
            var Back = new Serialisation(App.oAgora, ref err).getProductModule("Vision", 1, ref err);
            Assert.AreEqual(Licensee, Back.Licensee);
            Assert.AreEqual("", Back.SerialKey);
        }

        [Test]
        public void MenuAndMainControlOpenWithTheSetupTree()
        {
            var Menu = Run(() => App.createMenu());
            // The tags of the drop-down items under each top-level menu; OfType skips entries that
            // are not menu items, such as separators.
            var Tags = Menu.Items.Cast<ToolStripMenuItem>().SelectMany(m => m.DropDownItems.OfType<ToolStripMenuItem>()).Select(i => i.Tag as string).ToList();
            Assert.That(Tags, Does.Contain("QUIT").And.Contain("USER_ADD").And.Contain("SERIAL_SAVE"));
            string err = "";
            var Main = Run(() => App.getMainControl(ref err, true));
            Assert.AreEqual("", err);
            var Host = new Form();
            Host.Controls.Add(Main);
            // The main control is shown in a host form and events are pumped once, so the setup
            // tree is built before it is searched.
            Run(() => { Host.Show(); Application.DoEvents(); return 0; });
            // Controls walks the whole control tree, so the first TreeView anywhere inside the
            // main control is taken.
            var Tree = Controls(Main).OfType<TreeView>().First();
            var Setup = Tree.Nodes[0];
            Assert.AreEqual("SETUP", Setup.Tag);
            // The root's children must include these six tags; other nodes may stand beside them.
            Assert.That(Setup.Nodes.Cast<TreeNode>().Select(n => n.Tag as string), Is.SupersetOf(new[] { "SETUP/USERS", "SETUP/REMOTE", "SETUP/PROFILES", "SETUP/SECURITY", "SETUP/SERIAL", "SETUP/ALLOCATION" }));
        }

        /// <summary>
        /// Yields each child before its own descendants, a depth-first walk in which recursion goes
        /// as deep as the controls are nested.
        /// </summary>
        private static IEnumerable<Control> Controls(Control Parent)
        {
            foreach (Control C in Parent.Controls)
            {
                yield return C;
                foreach (var Inner in Controls(C)) yield return Inner;
            }
        }
    }
}
