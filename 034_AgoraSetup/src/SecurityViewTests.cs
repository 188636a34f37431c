/*
 * Exercises the SecurityViews object against a live engine session. A one-time setup opens a
 * session, logs on as the system user and gets the object. Each test then adds, reads, renames or
 * deletes views coded NunitView and NunitViewNew. Those two codes are deleted before all tests,
 * after each test and after the fixture, so every test starts without them, and errors from
 * deleting an absent view are not checked. SecurityViews methods write err only on failure, so the
 * tests reset err to an empty string before any call whose success they assert.
 */
using System;
using NUnit.Framework;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    [TestFixture]
    public class SecurityViewTests
    {
        /// <summary>
        /// Session object that owns logon and logoff and hands out the SecurityViews instance; the
        /// one-time setup replaces it with the session from SetupSession.Open.
        /// </summary>
        private SetupMain app;
        private SecurityViews oSecurity;

        /// <summary>
        /// Logs on with fixed system credentials; err is passed but never checked here, so a failed
        /// logon only shows up in later asserts.
        /// </summary>
        public void logon()
        {
            // logon
            string err = "";
            string userName = "system";
            string pwd = "";
            this.app.logon(userName, pwd, ref err);
        }

        [OneTimeSetUp]
        public void constructor()
        {
            string err = "";
            this.app = new SetupMain(ref err);
            // The tests use the session returned here, so err at the next assert reflects only the
            // SetupMain constructor call above, since Open takes no err.
            this.app = Agora.Setup.Tests.SetupSession.Open(); // behind the licence gate, on a local engine session
            
            Assert.AreEqual(err, "");

            this.logon();

            // create the object
            this.oSecurity = this.app.getSecurityViewObject(ref err);

            Assert.AreEqual(err, "");

            // Removes leftovers from an earlier run; when a view is absent, the delete writes a
            // DOES_NOT_EXIST message into err, which is not checked.
            this.oSecurity.deleteSecurityItem("NunitView", ref err);
            this.oSecurity.deleteSecurityItem("NunitViewNew", ref err);
        }

        /// <summary>
        /// Runs once after all tests: removes both test views, then ends the session.
        /// </summary>
        [OneTimeTearDown]
        public void dispose()
        {
            string err = "";
            this.oSecurity.deleteSecurityItem("NunitView", ref err);
            this.oSecurity.deleteSecurityItem("NunitViewNew", ref err);

            this.app.logoff(ref err);
        }

        /// <summary>
        /// Runs after every test, including one that stopped on a failed assert partway through, so
        /// a half-finished test cannot leave NunitView or NunitViewNew behind for the next one.
        /// </summary>
        [TearDown]
        public void teardown()
        {
            string err = "";

            this.oSecurity.deleteSecurityItem("NunitView", ref err);
            this.oSecurity.deleteSecurityItem("NunitViewNew", ref err);
        }

        [Test]
        public void getSecurityViewList()
        {
            string err = "";

            // Reads the cached list that SecurityViews rebuilt at construction and after each
            // change; the test only requires at least one view to exist.
            csDtoSecurityViewItem[] items = this.oSecurity.getSecurityViewList(ref err);

            Assert.IsTrue(err == "");
            Assert.IsNotNull(items);
            Assert.IsTrue(items.Length > 0);
        }

        [Test]
        public void getSecurityView()
        {
            string err = "";

            // The lookup lowercases both sides, so any letter case matches, but the leading space
            // must match exactly.
            csDtoSecurityViewItem item = this.oSecurity.getSecurityView(" administrator", ref err);

            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            Assert.IsTrue(item.Code.ToLower() == " administrator".ToLower());
        }

        [Test]
        public void getUserList()
        {
            string err = "";

            // getUserList never writes err, so the err assert cannot fail; only the returned array
            // is really checked.
            csDtoUserItem[] items = this.oSecurity.getUserList(ref err);

            Assert.IsTrue(err == "");
            Assert.IsNotNull(items);
            Assert.IsTrue(items.Length > 0);
        }

        [Test]
        public void getUserProfileList()
        {
            string err = "";

            // getUserProfileList also leaves err untouched and loads the profiles synchronously.
            csDtoUserProfileItem[] items = this.oSecurity.getUserProfileList(ref err);

            Assert.IsTrue(err == "");
            Assert.IsNotNull(items);
            Assert.IsTrue(items.Length > 0);
        }

        [Test]
        public void addSecurityView()
        {
            string err = "";

            csDtoSecurityViewItem item = new csDtoSecurityViewItem();
            item.Code = "NunitView";
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.IsAdmin = false;

            // item is passed by ref and replaced with the engine's stored copy, so after this call
            // it carries fields the engine filled in.
            this.oSecurity.addSecurityItem(ref item, ref err);

            Assert.IsTrue(err == "");

            // retrieve the item from the system
            item = this.oSecurity.getSecurityView(item.Code, ref err);

            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            Assert.IsTrue(item.Code.ToLower() == "NunitView".ToLower());
            // Cleans up inside the test; the per-test teardown would also remove it.
            this.oSecurity.deleteSecurityItem("NunitView", ref err);
        }

        [Test]
        public void addExisitngSecurityView()
        {
            string err = "";

            csDtoSecurityViewItem item = new csDtoSecurityViewItem();
            item.Code = "NunitView";
            item.Details = new csDtoSecurityViewDetailsList();
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.IsAdmin = false;

            this.oSecurity.addSecurityItem(ref item, ref err);

            Assert.IsTrue(err == "");

            // Same code with a changed flag: addSecurityItem finds the existing code and throws
            // before calling Create, so err is set and nothing is stored.
            item.IsAdmin = true;
            this.oSecurity.addSecurityItem(ref item, ref err);

            Assert.IsFalse(err == "");
            err = "";

            // retrieve the item from the system
            item = this.oSecurity.getSecurityView(item.Code, ref err);

            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            // IsAdmin still false proves the rejected second add did not overwrite the first
            // definition.
            Assert.IsFalse(item.IsAdmin);
            this.oSecurity.deleteSecurityItem("NunitView", ref err);
        }

        [Test]
        public void deleteSecurityView()
        {
            string err = "";

            csDtoSecurityViewItem item = new csDtoSecurityViewItem();
            item.Code = "NunitView";
            item.Details = new csDtoSecurityViewDetailsList();
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.IsAdmin = false;

            this.oSecurity.addSecurityItem(ref item, ref err);

            Assert.IsTrue(err == "");

            // Deletes the view that was just added.
            this.oSecurity.deleteSecurityItem("NunitView", ref err);

            Assert.IsTrue(err == "");

            item = this.oSecurity.getSecurityView(item.Code, ref err);

            // After the delete, the lookup finds no matching code, writes DOES_NOT_EXIST into err
            // and returns null.
            Assert.IsFalse(err == "");
            Assert.IsNull(item);
        }

        [Test]
        public void deleteNonExistantSecurityView()
        {
            string err = "";
            
            // Relies on setup and teardown having removed NunitView, so the delete fails its
            // existence check and never reaches the engine.
            this.oSecurity.deleteSecurityItem("NunitView", ref err);

            Assert.IsFalse(err == "");
        }

        [Test]
        public void editSecurityView()
        {
            string err = "";

            // create the security view
            csDtoSecurityViewItem item = new csDtoSecurityViewItem();
            item.Code = "NunitView";
            item.Details = new csDtoSecurityViewDetailsList();
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.IsAdmin = false;

            this.oSecurity.addSecurityItem(ref item, ref err);

            // After this add, item is the reloaded copy, so its BitPosition is the position the
            // engine assigned.
            Assert.IsTrue(err == "");

            // get the pos
            short pos = item.BitPosition;

            // make sure the "new" view does not exist
            this.oSecurity.getSecurityView("NunitViewNew", ref err);

            // should be a failure
            Assert.IsFalse(err == "");
            // The failed lookup left a message in err; clearing it lets the next assert detect a
            // real edit failure.
            err = "";

            // change the values of the one we are going to save
            item = new csDtoSecurityViewItem();
            item.Code = "NunitViewNew";
            // editSecurityItem finds the target by BitPosition, not by code. Reusing pos turns
            // this into a rename of NunitView to NunitViewNew that also stores two detail rows.
            item.BitPosition = pos;
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.Details.Add();
            item.Details.Item[1].Code = "guest";
            item.Details.Item[1].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP;

            // save
            this.oSecurity.editSecurityItem(item, ref err);

            // Passing err as the assert message shows the engine's error text when the edit fails.
            Assert.IsTrue(err == "", err);

            // attempt to get the old item
            this.oSecurity.getSecurityView("NunitView", ref err);

            // should be a failure
            Assert.IsFalse(err == "");
            err = "";

            // get the new item
            item = this.oSecurity.getSecurityView(item.Code, ref err);

            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            // Both detail rows were stored: the same guest code under the user category and the
            // group category.
            Assert.IsTrue(item.Details.Item.Length == 2);
            Assert.IsTrue(item.Code == "NunitViewNew");
            Console.WriteLine(Convert.ToString(item.BitPosition));
            Console.WriteLine(Convert.ToString(pos));
            // The rename must keep the bit position; the two console lines print both values for
            // diagnosis.
            Assert.IsTrue(item.BitPosition == pos);
            // NunitView no longer exists after the rename, so this delete only sets err, which is
            // not checked.
            this.oSecurity.deleteSecurityItem("NunitView", ref err);
            this.oSecurity.deleteSecurityItem("NunitViewNew", ref err);
        }

        [Test]
        public void editSecurityViewAndAdd()
        {
            string err = "";

            // create the security view
            csDtoSecurityViewItem item = new csDtoSecurityViewItem();
            item.Code = "NunitView";
            item.Details = new csDtoSecurityViewDetailsList();
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.IsAdmin = false;

            this.oSecurity.addSecurityItem(ref item, ref err);

            // Same setup as editSecurityView; this test then re-adds the old code and edits the
            // renamed view again.
            Assert.IsTrue(err == "", err);

            // get the pos
            short pos = item.BitPosition;

            // make sure the "new" view does not exist
            this.oSecurity.getSecurityView("NunitViewNew", ref err);

            // should be a failure
            Assert.IsFalse(err == "");
            err = "";

            // change the values of the one we are going to save
            item = new csDtoSecurityViewItem();
            item.Code = "NunitViewNew";
            item.BitPosition = pos;
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.Details.Add();
            item.Details.Item[1].Code = "guest";
            item.Details.Item[1].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP;

            // save
            this.oSecurity.editSecurityItem(item, ref err);

            Assert.IsTrue(err == "", err);

            // attempt to get the old item
            this.oSecurity.getSecurityView("NunitView", ref err);

            // should be a failure
            Assert.IsFalse(err == "");
            err = "";

            // get the new item
            item = this.oSecurity.getSecurityView(item.Code, ref err);

            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            Assert.IsTrue(item.Details.Item.Length == 2);
            Assert.IsTrue(item.Code == "NunitViewNew");
            Console.WriteLine(Convert.ToString(item.BitPosition));
            Console.WriteLine(Convert.ToString(pos));
            Assert.IsTrue(item.BitPosition == pos);


            item = new csDtoSecurityViewItem();
            item.Code = "NunitView";
            item.Details = new csDtoSecurityViewDetailsList();
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.IsAdmin = false;

            // Re-adding NunitView succeeds because the rename freed that code.
            this.oSecurity.addSecurityItem(ref item, ref err);

            Assert.IsTrue(err == "");


            item = new csDtoSecurityViewItem();
            item.Code = "NunitViewNew";
            item.BitPosition = pos;
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.Details.Add();
            item.Details.Item[1].Code = "guest";
            item.Details.Item[1].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP;

            // save
            this.oSecurity.editSecurityItem(item, ref err);

            // Editing with the same pos and the same code NunitViewNew makes oldCode equal
            // itm.Code, so the duplicate-name check is skipped and Update runs again.
            Assert.IsTrue(err == "");


            this.oSecurity.deleteSecurityItem("NunitView", ref err);
            this.oSecurity.deleteSecurityItem("NunitViewNew", ref err);
        }

        [Test]
        public void editNonExistantSecurityView()
        {
            string err = "";

            // create the security view
            csDtoSecurityViewItem item = new csDtoSecurityViewItem();
            item.Code = "NunitView";
            item.Details = new csDtoSecurityViewDetailsList();
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;

            // change the values of the one we are going to save
            item = new csDtoSecurityViewItem();
            item.Code = "NunitView";
            // The edit is expected to fail only because no current view holds BitPosition 999, so
            // editSecurityItem throws DOES_NOT_EXIST before Update.
            item.BitPosition = 999;
            item.Details.Add();
            item.Details.Item[0].Code = "guest";
            item.Details.Item[0].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER;
            item.Details.Add();
            item.Details.Item[1].Code = "guest";
            item.Details.Item[1].Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP;

            // save
            this.oSecurity.editSecurityItem(item, ref err);

            // The failed edit must report an error.
            Assert.IsFalse(err == "");

            // get the item
            item = this.oSecurity.getSecurityView(item.Code, ref err);

            // should fail
            Assert.IsFalse(err == "");
            // A null result confirms the failed edit created nothing under that code.
            Assert.IsNull(item);
            this.oSecurity.deleteSecurityItem("NunitView", ref err);
        }
    }
}
