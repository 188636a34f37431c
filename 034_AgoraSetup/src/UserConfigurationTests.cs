using System.Windows.Forms;
using NUnit.Framework;
using Agora.Engine;



namespace Agora.Setup
{
    /// <summary>
    /// Unit Test for user configuration. Will test the following:
    ///     Add new user
    ///     Add existing user (should fail)
    ///     Edit existing user
    ///     Edit non-existant user (should fail)
    ///     Remove existing user
    ///     Remove non-existant user (should fail)
    ///     Refresh User list
    ///     Get user item
    ///     Get non-existant user item (should fail)
    ///     Get User list
    ///     Get Profile list
    ///     Get profile item
    ///     Get non-existant profile item (should fail)
    ///     Get profile user mappings
    ///     Get non-existant profile user mappings (should fail)
    ///     Get user mappings
    ///     Get non-existant user mappings (should fail)
    ///     Get Domains
    ///     Get Domain items
    ///     Get Non-existant Domain items (should fail)
    /// </summary>
    [TestFixture]
    public class UserConfigurationTests
    {
        private SetupMain app;
        private UserConfiguration oUserConfig;
        
        /// <summary>
        /// Method for logging on. Needs to refer to a user with admim rights.
        /// </summary>
        public void logon()
        {
            string err = "";
            string vUserName = "system";
            // The "system" user is expected to have an empty password on the test server.
            string vPassword = "";
            app.logon(vUserName, vPassword, ref err);
        }

        /// <summary>
        /// Method called when running tests. Inits Agora, logs on and
        /// creates object of type UserConfiguration to test against.
        /// </summary>
        [OneTimeSetUp]
        public void constructor()
        {
            string err="";
            app = new SetupMain(ref err);
            // The session is opened against the server address configured for the NUnit runs.
            app = Agora.Setup.Tests.SetupSession.Open(); // behind the licence gate, on a local engine session
            Assert.AreEqual(err, "");
            this.logon();
            oUserConfig = app.getUserConfigurationObject(ref err);
            Assert.AreEqual(err, "");
            // Removes a "NunitTest" user left over from an earlier aborted run. A not-found error
            // here is expected and is ignored.
            oUserConfig.removeUser("NunitTest", ref err);
        }

        /// <summary>
        /// Method called when finished running tests. Cleans up object and closes connection.
        /// </summary>
        [OneTimeTearDown]
        public void dispose()
        {
            string err = "";
            // Final cleanup before logging off. Its error is also ignored.
            oUserConfig.removeUser("NunitTest", ref err);
            app.logoff(ref err);
        }

        /// <summary>
        /// Adds new user to DB and then removed it.
        /// </summary>
        [Test]
        public void addNewUser()
        {
            string err = "";
            csDtoUserAdminItem testUserItem = new csDtoUserAdminItem();
            testUserItem.Code = "NunitTest";
            testUserItem.Description = "TestUser";
            testUserItem.Password = new csDtoUserAdminPassword();
            // err is overwritten by the later calls, so only the result of addUser is asserted.
            testUserItem.ProductMapping = oUserConfig.getUserMappingListProfile("guest", ref err);
            testUserItem.IntegratedSecurity = new csDtoUserAdminIntegratedSecurity();
            // An empty array is supplied instead of null for the integrated-security items.
            testUserItem.IntegratedSecurity.Item = new csDtoUserAdminIntegratedSecurityItem[0];
            testUserItem.Profile = oUserConfig.getUserAdminProfileItem("guest",ref err);
            oUserConfig.addUser(testUserItem, ref err);
            Assert.AreEqual(err, "");
            // The user is removed here so that other tests can reuse the "NunitTest" code.
            oUserConfig.removeUser(testUserItem.Code, ref err);
        }

        /// <summary>
        /// Tries to add a user when one already exists with that name (and then removes it).
        /// </summary>
        [Test]
        public void addExistingUser()
        {
            string err = "";
            csDtoUserAdminItem testUserItem = new csDtoUserAdminItem();
            testUserItem.Code = "NunitTest";
            testUserItem.Description = "TestUser";
            testUserItem.Password = new csDtoUserAdminPassword();
            testUserItem.ProductMapping = oUserConfig.getUserMappingListProfile("guest", ref err);
            testUserItem.IntegratedSecurity = new csDtoUserAdminIntegratedSecurity();
            testUserItem.IntegratedSecurity.Item = new csDtoUserAdminIntegratedSecurityItem[0];
            testUserItem.Profile = oUserConfig.getUserAdminProfileItem("guest", ref err);
            // The outcome of the first add is not checked. Only the second add, which must be
            // rejected as a duplicate, is asserted.
            oUserConfig.addUser(testUserItem, ref err);
            oUserConfig.addUser(testUserItem, ref err);
            Assert.IsFalse(err == "");
            oUserConfig.removeUser(testUserItem.Code, ref err);
        }

        /// <summary>
        /// Attmpts to delete a user.
        /// </summary>
        [Test]
        public void deleteExistingUser()
        {
            string err = "";
            csDtoUserAdminItem testUserItem = new csDtoUserAdminItem();
            testUserItem.Code = "NunitTest";
            testUserItem.Description = "TestUser";
            testUserItem.Password = new csDtoUserAdminPassword();
            testUserItem.ProductMapping = oUserConfig.getUserMappingListProfile("guest", ref err);
            testUserItem.IntegratedSecurity = new csDtoUserAdminIntegratedSecurity();
            testUserItem.IntegratedSecurity.Item = new csDtoUserAdminIntegratedSecurityItem[0];
            testUserItem.Profile = oUserConfig.getUserAdminProfileItem("guest", ref err);
            oUserConfig.addUser(testUserItem, ref err);
            oUserConfig.removeUser(testUserItem.Code, ref err);
            // Passes only if both the add and the remove left err empty, since removeUser keeps
            // the add's error unless it overwrites it.
            Assert.AreEqual("", err);
        }

        /// <summary>
        /// Attempts to delete a non-existant user.
        /// </summary>
        [Test]
        public void deleteNonExistantUser()
        {
            string err = "";
            // Relies on setup, and on every other test, having removed "NunitTest" beforehand.
            oUserConfig.removeUser("NunitTest", ref err);
            Assert.IsFalse(err == "");
        }

        /// <summary>
        /// Gets the Admin user list.
        /// </summary>
        [Test]
        public void getUserList()
        {
            string err = "";
            // Requires at least one admin user to exist on the server.
            Agora.Engine.csDtoUserAdminItem[] userList = oUserConfig.getUserListAdmin(ref err);
            Assert.IsNotNull(userList);
            Assert.IsTrue(userList.Length > 0);            
        }


        /// <summary>
        /// Gets the details of the user called guest
        /// </summary>
        [Test]
        public void getUserItem()
        {
            string err = "";
            // Requires a user with the exact code "guest" to exist.
            Agora.Engine.csDtoUserAdminItem item = oUserConfig.getUserAdmin("guest", ref err);
            Assert.IsNotNull(item);
            Assert.IsFalse(item.Code == "");
        }

        /// <summary>
        /// Attempts to get a non-existant user.
        /// </summary>
        [Test]
        public void getNonExistantUserItem()
        {
            string err = "";
            Agora.Engine.csDtoUserAdminItem item = oUserConfig.getUserAdmin("NunitTest", ref err);
            // Only the null result is asserted here, not err.
            Assert.IsNull(item);
        }

        /// <summary>
        /// Refreshes the user list and makes sure it has non-zero length.
        /// </summary>
        [Test]
        public void refreshUsersFromServer()
        {
            string err = "";
            // Starts a background reload. The list read afterwards comes from oUtilities, whether
            // or not the reload has finished.
            oUserConfig.refreshUserListAdmin(ref err);
            Assert.IsTrue(err == "");
            Assert.IsTrue(oUserConfig.getUserListAdmin(ref err).Length > 0);
        }

        /// <summary>
        /// Gets the profile list.
        /// </summary>
        [Test]
        public void getUserProfileList()
        {
            Agora.Engine.csDtoUserProfileItem[] item = oUserConfig.getUserProfileList();
            Assert.IsNotNull(item);
            Assert.IsTrue(item.Length > 0);
        }

        /// <summary>
        /// Gets the profile called guest.
        /// </summary>
        [Test]
        public void getUserProfileItem()
        {
            string err = "";
            Agora.Engine.csDtoUserProfileItem item = oUserConfig.getUserProfileItem("guest", ref err);
            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            Assert.IsFalse(item.Code == "");
        }

        /// <summary>
        /// Attempts to get a non-existant profile.
        /// </summary>
        [Test]
        public void getNonExistantUserProfileItem()
        {
            string err = "";
            // "NunitProfile" is expected not to exist on the server.
            Agora.Engine.csDtoUserProfileItem item = oUserConfig.getUserProfileItem("NunitProfile", ref err);
            Assert.IsFalse(err == "");
            Assert.IsNull(item);
        }

        /// <summary>
        /// Gets the user mappings for profile guest.
        /// </summary>
        [Test]
        public void getProfileUserMappings()
        {
            string err = "";
            // The "guest" profile must have at least one product mapping.
            Agora.Engine.csDtoUserAdminProductMapping item = oUserConfig.getUserMappingListProfile("guest", ref err);
            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            Assert.IsNotNull(item.Item);
            Assert.IsTrue(item.Item.Length > 0);
        }

        /// <summary>
        /// Attempts to get user mappings for a non-existant profile.
        /// </summary>
        [Test]
        public void getNonExistantProfileUserMappings()
        {
            string err = "";
            Agora.Engine.csDtoUserAdminProductMapping item = oUserConfig.getUserMappingListProfile("NunitProfile", ref err);
            Assert.IsFalse(err == "");
            Assert.IsNull(item);
        }

        /// <summary>
        /// Gets the user mappings for given user and given profile.
        /// </summary>
        [Test]
        public void getUserMappings()
        {
            string err = "";
            Agora.Engine.csDtoUserAdminProductMapping item = oUserConfig.getUserMappingList("guest", "guest", ref err);
            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            Assert.IsNotNull(item.Item);
            Assert.IsTrue(item.Item.Length > 0);
        }

        /// <summary>
        /// Attmpts to get the user mappings for a nonexistant user and non-existant profile. 
        /// </summary>
        [Test]
        public void getNonExistantUserMappings()
        {
            string err = "";
            // Both the user code and the profile code are expected not to exist.
            Agora.Engine.csDtoUserAdminProductMapping item = oUserConfig.getUserMappingList("NunitUser", "NunitProfile", ref err);
            Assert.IsFalse(err == "");
            Assert.IsNull(item);
        }

        /// <summary>
        /// Gets a list of the windows domains.
        /// </summary>
        [Test]
        public void getDomainList()
        {
            string err = "";
            // The synchronous overload is used so that the cache is filled before getDomainList
            // reads it.
            oUserConfig.loadDomainList(ref err);
            Assert.IsTrue(err == "");
            string[] item = oUserConfig.getDomainList(ref err);
            Assert.IsNotNull(item);
            Assert.IsTrue(err == "");
            Assert.IsTrue(item.Length>0);
        }

        /// <summary>
        /// Gets a list of the windows domain items (users and groups).
        /// </summary>
        [Test]
        public void getDomainItemList()
        {
            string err = "";
            // Requires a reachable domain with this name that contains at least one user or group.
            string[] item = oUserConfig.loadDomainItemList("RENVEREX", true, true, ref err);
            Assert.IsNotNull(item);
            Assert.IsTrue(err == "");
            Assert.IsTrue(item.Length > 0); 
        }

        /// <summary>
        /// Attmpts to get a list of User/Groups for a non existant domain.
        /// </summary>
        [Test]
        public void getNonExistantDomainItemList()
        {
            string err = "";
            // The LDAP bind is expected to fail for an unknown domain, so err is set and null is
            // returned.
            string[] item = oUserConfig.loadDomainItemList("NunitDomain", true, true, ref err);
            Assert.IsNull(item);
            Assert.IsFalse(err == "");
        }

        /// <summary>
        /// Adds a new user, changes one of the attributes then checks that this attribute has changed
        /// for that given user. Then removes the user.
        /// </summary>
        [Test]
        public void editExistingUser()
        {
            string err = "";
            csDtoUserAdminItem testUserItem = new csDtoUserAdminItem();
            testUserItem.Code = "NunitTest";
            testUserItem.Description = "TestUser";
            testUserItem.Password = new csDtoUserAdminPassword();
            testUserItem.ProductMapping = oUserConfig.getUserMappingListProfile("guest", ref err);
            testUserItem.IntegratedSecurity = new csDtoUserAdminIntegratedSecurity();
            testUserItem.IntegratedSecurity.Item = new csDtoUserAdminIntegratedSecurityItem[0];
            testUserItem.Profile = oUserConfig.getUserAdminProfileItem("guest", ref err);
            oUserConfig.addUser(testUserItem, ref err);
            Assert.AreEqual(err, "");
            testUserItem.Description = "TestUser Modified";
            // setUserDetails updates the user and then starts a list refresh.
            oUserConfig.setUserDetails(testUserItem, ref err);
            Assert.AreEqual(err, "");
            // Calls the refresh test directly, so its asserts also run as part of this test.
            this.refreshUsersFromServer();
            // The user is read back from the server list to confirm the changed description was
            // stored.
            testUserItem = oUserConfig.getUserAdmin("NunitTest", ref err);
            Assert.IsNotNull(testUserItem);
            Assert.IsTrue(testUserItem.Code == "NunitTest");
            Assert.IsTrue(testUserItem.Description == "TestUser Modified");
            oUserConfig.removeUser(testUserItem.Code, ref err);
        }

        /// <summary>
        /// Attempts to edit a user that does not already exist.
        /// </summary>
        [Test]
        public void editNonExistantUser()
        {
            string err = "";
            csDtoUserAdminItem testUserItem = new csDtoUserAdminItem();
            testUserItem.Code = "NunitTest";
            testUserItem.Description = "TestUser";
            testUserItem.Password = new csDtoUserAdminPassword();
            testUserItem.ProductMapping = oUserConfig.getUserMappingListProfile("guest", ref err);
            testUserItem.IntegratedSecurity = new csDtoUserAdminIntegratedSecurity();
            testUserItem.IntegratedSecurity.Item = new csDtoUserAdminIntegratedSecurityItem[0];
            testUserItem.Profile = oUserConfig.getUserAdminProfileItem("guest", ref err);
            testUserItem.Description = "TestUser Modified";
            // Must fail because "NunitTest" was never added in this test.
            oUserConfig.setUserDetails(testUserItem, ref err);
            Assert.IsFalse(err == "");
            // Cleanup in case the update created the user. The resulting not-found error is
            // ignored.
            oUserConfig.removeUser(testUserItem.Code, ref err);
        }
    }
}
