/*
 * Runs NUnit integration tests of the remote user and group operations of a UserRemote taken from
 * a logged-on SetupMain session. One-time setup opens the session, logs on, gets the UserRemote
 * and deletes any NunitRemoteUser and NunitRemoteGroup entries before the tests run. One-time
 * teardown deletes those entries again and logs off. Each test passes a single ostrError string by
 * ref through its calls and treats empty text as success and any text as failure. Tests that
 * create an item remove it at their end, and the read tests need a "guest" user and a "guest"
 * group to exist already.
 */
using Agora.Engine;

using NUnit.Framework;



namespace Agora.Setup

{
    [TestFixture]

	public class UserRemoteTests

	{

    	/// <summary>
    	/// Session shared by all tests; set in constructor and used again by dispose to log off.
    	/// </summary>
    	private SetupMain app;

        /// <summary>
        /// Remote user and group API taken from the logged-on session; every test calls through
        /// this one instance.
        /// </summary>
        private UserRemote oUserRemote;



        /// <summary>
        /// Logs the session on with the fixed system credentials, passed to app.logon in the order
        /// password then login; the error text it writes is not asserted here.
        /// </summary>
        public void logon()

        {

            string ostrError = "";



            string systemPassword = "system";

            string systemLogin = "";

           

            app.logon(systemPassword, systemLogin, ref ostrError);

        }



        /// <summary>

        /// This method will be automatically invoked once before all test cases.

        /// NUnit requires this method to be public.

        /// </summary>

        [OneTimeSetUp]

        public void constructor()

        {

            string ostrError = "";



            app = new SetupMain(ref ostrError);



            //Session starts

            app = Agora.Setup.Tests.SetupSession.Open(); // behind the licence gate, on a local engine session

            // Checks the text left by the SetupMain constructor, which is the only call so far
            // that writes ostrError.
            Assert.AreEqual(ostrError, "");



            // Logs on before the remote object is requested, so that object comes from a logged-on
            // session.
            logon();



            oUserRemote = app.getRemoteUserObject(ref ostrError);

            Assert.AreEqual(ostrError, "");



            // Clears leftovers so the "NonExistant" tests find both codes absent; the error text
            // is not checked because removing an absent item reports an error, as
            // removeNonExistantRemoteUser expects.
            oUserRemote.removeRemoteUser("NunitRemoteUser", ref ostrError);

            oUserRemote.removeRemoteGroup("NunitRemoteGroup", ref ostrError);

        }



        /// <summary>

        /// This method will be automatically invoked once after all test cases are finished.

        /// NUnit requires this method to be public.

        /// </summary>

        [OneTimeTearDown]

        public void dispose()

        {

            string ostrError = "";



            // Removes the test items again in case a test stopped at a failed assertion before its
            // own clean up; errors are ignored for the same reason as in setup.
            oUserRemote.removeRemoteUser("NunitRemoteUser", ref ostrError);

            oUserRemote.removeRemoteGroup("NunitRemoteGroup", ref ostrError);



            // Logoff comes after the removals, which still need the open session.
            app.logoff(ref ostrError);

        }



        [Test]

        public  void getRemoteUserList()

        {

            string ostrError = "";



            // Act

            csDtoUserRemoteSecItem[] myUsers;

            myUsers= oUserRemote.getRemoteUserList(ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            Assert.IsNotNull(myUsers);

            // Expects the engine to hold at least one user, such as the guest user read by
            // getRemoteUserItem.
            Assert.IsTrue(myUsers.Length > 0);

        }



        [Test]

        public void getRemoteGroupList()

        {

            string ostrError = "";



            // Act

            csDtoUserRemoteSecGroupItem[] myGroups;

            myGroups = oUserRemote.getRemoteGroupList(ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            Assert.IsNotNull(myGroups);

            Assert.IsTrue(myGroups.Length > 0);

        }



        [Test]

        public void getRemoteUserItem()

        {

            // Arrange

            string ostrError = "";                        



            // Act

            csDtoUserRemoteSecItem myUser;

            // Relies on a user coded "guest" existing; the == comparison below is ordinal, so the
            // case of the code must match exactly.
            myUser=oUserRemote.getRemoteUser("guest", ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            Assert.IsNotNull(myUser);

            Assert.IsTrue(myUser.Code == "guest");

        }



        [Test]

        public void getRemoteGroupItem()

        {

            string ostrError = "";



            // Act

            csDtoUserRemoteSecGroupItem myGroup;

            // Relies on a group coded "guest" existing, the same group the add tests put new users
            // in.
            myGroup = oUserRemote.getRemoteGroup("guest", ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            Assert.IsNotNull(myGroup);

            Assert.IsTrue(myGroup.Code == "guest");

        }



        [Test]

        public void getNonExistantRemoteUserItem()

        {

            string ostrError = "";



            // Act

            csDtoUserRemoteSecItem myUser;

            // NunitRemoteUser is absent here because setup removed it and each test that creates
            // it removes it again; the call must report an error and return null.
            myUser = oUserRemote.getRemoteUser("NunitRemoteUser", ref ostrError);



            // Assert

            Assert.IsFalse(ostrError == "");

            Assert.IsNull(myUser);

        }



        [Test]

        public void getNonExistantRemoteGroupItem()

        {

            string ostrError = "";



            // Act

            csDtoUserRemoteSecGroupItem myGroup;

            myGroup = oUserRemote.getRemoteGroup("NunitRemoteGroup", ref ostrError);



            // Assert

            Assert.IsFalse(ostrError == "");

            Assert.IsNull(myGroup);

        }



        [Test]

        public void addRemoteUser()

        {

            // Add Test Item

            string ostrError = "";



            // Arrange - Create Item

            csDtoUserRemoteSecItem newUser = new csDtoUserRemoteSecItem();

            newUser.Code = "NunitRemoteUser";

            // Puts the user in the guest group, which getRemoteGroupItem expects to exist.
            newUser.GroupCode = "guest";

            newUser.Password = "";



            // Act

            oUserRemote.createRemoteUser(newUser, ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            // Reads the user back to show the creation was stored; ostrError is still empty here,
            // so any text afterwards comes from this read.
            newUser =oUserRemote.getRemoteUser(newUser.Code, ref ostrError);

            Assert.IsTrue(ostrError == "");

            Assert.IsTrue(newUser.Code=="NunitRemoteUser");



            // Clean up

            oUserRemote.removeRemoteUser("NunitRemoteUser", ref ostrError);

        }



        [Test]

        public void addExistingRemoteUser()

        {

            // Add Test Item

            string ostrError = "";



            // Schedule for Deletion

            csDtoUserRemoteSecItem newUser = new csDtoUserRemoteSecItem();

            newUser.Code = "NunitRemoteUser";

            newUser.GroupCode = "guest";

            newUser.Password = "";

            // The first creation must succeed so that the second call below meets an existing code
            // and is expected to report an error.
            oUserRemote.createRemoteUser(newUser, ref ostrError);

            Assert.IsTrue(ostrError == "");



            // Act

            oUserRemote.createRemoteUser(newUser, ref ostrError ); 



            // Assert

            Assert.IsFalse(ostrError == "");



            // Clean up

            oUserRemote.removeRemoteUser("NunitRemoteUser", ref ostrError);

        }

        
       [Test]

        public void addRemoteGroup()

        {

            // Add Test Item

            string ostrError = "";



            // Arrange - Create Item

            csDtoUserRemoteSecGroupItem newGroup = new csDtoUserRemoteSecGroupItem();

            newGroup.Code = "NunitRemoteGroup";

            newGroup.Description = "";

            newGroup.Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem;



            // Act

            oUserRemote.createRemoteUserGroup(newGroup, ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            newGroup = oUserRemote.getRemoteGroup(newGroup.Code, ref ostrError);

            Assert.IsTrue(ostrError == "");

            Assert.IsTrue(newGroup.Code == "NunitRemoteGroup");



            // Clean up

            oUserRemote.removeRemoteGroup("NunitRemoteGroup", ref ostrError);

        }

        
        
       [Test]

        public void addExistingRemoteGroup()

        {

            // Add Test Item

            string ostrError = "";



            // Schedule for Deletion

            csDtoUserRemoteSecGroupItem newGroup = new csDtoUserRemoteSecGroupItem();

            newGroup.Code = "NunitRemoteGroup";

            newGroup.Description = "";

            newGroup.Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem;

            // The first creation must succeed so that the second call below meets an existing
            // group code and is expected to report an error.
            oUserRemote.createRemoteUserGroup(newGroup, ref ostrError);

            Assert.IsTrue(ostrError == "");



            // Act

            oUserRemote.createRemoteUserGroup(newGroup, ref ostrError );



            // Assert

            Assert.IsFalse(ostrError == "");



            // Clean up

            oUserRemote.removeRemoteGroup("NunitRemoteGroup", ref ostrError);

        }

        
        
       [Test]

        public void removeRemoteUser()

        {

            // Add Test Item

            string ostrError = "";



            // Schedul for Deletion

            csDtoUserRemoteSecItem newItem = new csDtoUserRemoteSecItem();

            newItem.Code = "NunitRemoteUser";

            newItem.GroupCode = "guest";

            newItem.Password = "";

            // The creation's error is not asserted; because ostrError is passed by ref to both
            // calls, the assertion below sees whatever text the removal leaves in it.
            oUserRemote.createRemoteUser(newItem, ref ostrError);



            // Act

            oUserRemote.removeRemoteUser(newItem.Code, ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

        }



        [Test]

        public void removeNonExistantRemoteUser()

        {

            string ostrError = "";



            // Schedul for Deletion

            csDtoUserRemoteSecItem newItem = new csDtoUserRemoteSecItem();

            // Only Code is passed to the removal below; the group and password fields set here do
            // not reach the call.
            newItem.Code = "NunitRemoteUser";

            newItem.GroupCode = "guest";

            newItem.Password = "";



            // Act

            oUserRemote.removeRemoteUser(newItem.Code, ref ostrError);



            // Assert

            Assert.IsFalse(ostrError == "");

        }



        [Test]

        public void removeRemoteGroup()

        {

            // Add Test Item

            string ostrError = "";



            // Schedule for Deletion

            csDtoUserRemoteSecGroupItem newGroup = new csDtoUserRemoteSecGroupItem();

            newGroup.Code = "NunitRemoteGroup";

            newGroup.Description = "";

            newGroup.Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem;

            // The creation's error is not asserted; the assertion below sees whatever text the
            // removal leaves in the shared ostrError.
            oUserRemote.createRemoteUserGroup(newGroup, ref ostrError);



            // Act

            oUserRemote.removeRemoteGroup(newGroup.Code, ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

        }



        [Test]

        public void removeNonExistantRemoteGroup()

        {

            string ostrError = "";



            // Schedul for Deletion

            csDtoUserRemoteSecGroupItem newGroup = new csDtoUserRemoteSecGroupItem();

            newGroup.Code = "NunitRemoteGroup";

            newGroup.Description = "";

            newGroup.Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem;



            // Act

            oUserRemote.removeRemoteGroup(newGroup.Code, ref ostrError);



            // Assert

            Assert.IsFalse(ostrError == "");

        }



        [Test]

        public void modifyRemoteUser()

        {

            // Add Test Item

            string ostrError = "";



            // Schedul for Modification

            csDtoUserRemoteSecItem newItem = new csDtoUserRemoteSecItem();

            newItem.Code = "NunitRemoteUser";

            newItem.GroupCode = "guest";

            newItem.Password = "";

            oUserRemote.createRemoteUser(newItem, ref ostrError);



            // Act

            newItem.Password = "NunitPassword";

            // Only the password differs from the created user, so the read-back below shows
            // whether the modification was stored.
            oUserRemote.modifyRemoteUser(newItem, ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            newItem = oUserRemote.getRemoteUser(newItem.Code, ref ostrError);

            Assert.IsTrue(ostrError == "");

            Assert.IsNotNull(newItem);

            // The assertion requires getRemoteUser to return the password exactly as set.
            Assert.IsTrue(newItem.Password == "NunitPassword");



            // Clean up

            oUserRemote.removeRemoteUser(newItem.Code, ref ostrError);

        }



        [Test]

        public void modifyNonExistantRemoteUser()

        {

            string ostrError = "";



            // Act

            csDtoUserRemoteSecItem newItem = new csDtoUserRemoteSecItem();

            newItem.Code = "NunitRemoteUser";

            newItem.GroupCode = "guest";

            newItem.Password = "";

            newItem.Password = "NunitPassword";

            // No user was created first, yet the assertions below require no error and a readable
            // user afterwards, so this test expects modifyRemoteUser to add a missing user.
            oUserRemote.modifyRemoteUser(newItem, ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            newItem = oUserRemote.getRemoteUser(newItem.Code, ref ostrError);

            Assert.IsTrue(ostrError == "");

            Assert.IsNotNull(newItem);

            Assert.IsTrue(newItem.Password == "NunitPassword");

             

            // Clean up

            oUserRemote.removeRemoteUser(newItem.Code, ref ostrError);

        }



        [Test]

        public void modifyRemoteGroup()

        {

            // Add Test Item

            string ostrError = "";



            // Arrange - Create Item

            csDtoUserRemoteSecGroupItem newGroup = new csDtoUserRemoteSecGroupItem();

            newGroup.Code = "NunitRemoteGroup";

            newGroup.Description = "";

            newGroup.Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem;

            oUserRemote.createRemoteUserGroup(newGroup, ref ostrError);



            // Act

            newGroup.Description = "Modified Description";

            // Only the description differs from the created group, so the read-back below shows
            // whether the modification was stored.
            oUserRemote.modifyRemoteUserGroup(newGroup, ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            newGroup = oUserRemote.getRemoteGroup(newGroup.Code, ref ostrError);

            Assert.IsTrue(ostrError == "");

            Assert.IsNotNull(newGroup);

            Assert.IsTrue(newGroup.Description == "Modified Description");



            // Clean up

            oUserRemote.removeRemoteGroup(newGroup.Code, ref ostrError);

        }

       

        [Test]

        public void modifyNonExistantRemoteGroup()

        {

            string ostrError = "";



            // Arrange - Create Item

            csDtoUserRemoteSecGroupItem newGroup = new csDtoUserRemoteSecGroupItem();

            newGroup.Code = "NunitRemoteGroup";

            newGroup.Description = "";

            newGroup.Category = csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY.nonsystem;



            // Act

            newGroup.Description = "Modified Description";

            // No group was created first, yet the assertions below require no error and a readable
            // group afterwards, so this test expects modifyRemoteUserGroup to add a missing group.
            oUserRemote.modifyRemoteUserGroup(newGroup, ref ostrError);



            // Assert

            Assert.IsTrue(ostrError == "");

            newGroup = oUserRemote.getRemoteGroup(newGroup.Code, ref ostrError);

            Assert.IsTrue(ostrError == "");

            Assert.IsNotNull(newGroup);

            Assert.IsTrue(newGroup.Description == "Modified Description");



            // Clean up

            oUserRemote.removeRemoteGroup(newGroup.Code, ref ostrError);

        }           	

	}

}
