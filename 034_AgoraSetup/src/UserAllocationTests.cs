/*
 * Tests the UserAllocation object against a live engine session. The one-time setup opens one
 * session, logs on as "system" and fetches a single UserAllocation that every test shares. Each
 * test first picks the current application with setCurrentApp and then queries it. Errors come
 * back through a ref string, and an empty string means success. Tests on "ss4" expect no message,
 * non-null lists and counts of zero or more. Tests on "NunitProduct" expect a message, null lists
 * and counts of exactly zero. The session is logged off once, after all tests.
 */
using System.Windows.Forms;
using NUnit.Framework;

using Agora.Engine;

namespace Agora.Setup
{
    [TestFixture]
    public class UserAllocationTests
    {
        private SetupMain app;
        private UserAllocation oAllocation;

        /// <summary>
        /// Logs on as "system" with an empty password; the message is not asserted here.
        /// </summary>
        public void logon()
        {
            string sErrMsg = "";
            string sUser = "system";
            string sPassword = "";
            app.logon(sUser, sPassword, ref sErrMsg);
        }

        [OneTimeSetUp]
        public void constructor()
        {
            string sErrMsg = "";

            app = new SetupMain(ref sErrMsg);
            // The assertion below checks only the message left by the SetupMain constructor,
            // because Open takes no error argument.
            app = Agora.Setup.Tests.SetupSession.Open(); // behind the licence gate, on a local engine session
            Assert.AreEqual(sErrMsg, "");

            logon();

            // Fetched after logon and kept for the whole fixture, so its current application
            // carries over from test to test.
            oAllocation = app.getUserAllocationObject(ref sErrMsg);
            Assert.AreEqual(sErrMsg, "");
        }

        [OneTimeTearDown]
        public void dispose()
        {
            string sErrMsg = "";
            app.logoff(ref sErrMsg);
        }

        [Test]
        public void getProductList()
        {
            string sErrorMsg = "";
            csDtoProductItem[] oList = oAllocation.getProductList(ref sErrorMsg);
            Assert.IsTrue(sErrorMsg == "");
            Assert.IsNotNull(oList);
            Assert.IsTrue(oList.Length > 0);
        }

        [Test]
        public void getAllocatedUserList()
        {
            string sErrorMsg = "";
            oAllocation.setCurrentApp("ss4", 1, csEngineConstants.LS_APPLICATION.TRADE, ref sErrorMsg);
            Assert.IsTrue(sErrorMsg == "");
            string[] oList = oAllocation.getAllocatedUserList(ref sErrorMsg);
            Assert.IsTrue(sErrorMsg == "");
            Assert.IsNotNull(oList);
        }

        [Test]
        public void getInvalidAllocatedUserList()
        {
            string sErrorMsg = "";
            // The test expects this failed selection to leave no usable current application, even
            // if an earlier test had selected "ss4".
            oAllocation.setCurrentApp("NunitProduct", 1, csEngineConstants.LS_APPLICATION.TRADE, ref sErrorMsg);
            Assert.IsTrue(sErrorMsg != "");
            // The message is reset so the next assertion reflects getAllocatedUserList's own
            // failure, not the text left by setCurrentApp.
            sErrorMsg = "";
            string[] oList = oAllocation.getAllocatedUserList(ref sErrorMsg);
            Assert.IsFalse(sErrorMsg == "");
            Assert.IsNull(oList);
        }

        [Test]
        public void getUnAllocatedUserList()
        {
            string sErrorMsg = "";
            oAllocation.setCurrentApp("ss4", 1, csEngineConstants.LS_APPLICATION.TRADE, ref sErrorMsg);
            Assert.IsTrue(sErrorMsg == "");
            string[] oList = oAllocation.getUnallocatedUserList(ref sErrorMsg);
            Assert.IsTrue(sErrorMsg == "");
            Assert.IsNotNull(oList);
        }

        [Test]
        public void getInvalidUnAllocatedUserList()
        {
            string sErrorMsg = "";
            oAllocation.setCurrentApp("NunitProduct", 1, csEngineConstants.LS_APPLICATION.TRADE, ref sErrorMsg);
            Assert.IsFalse(sErrorMsg == "");
            sErrorMsg = "";
            string[] oList = oAllocation.getUnallocatedUserList(ref sErrorMsg);
            Assert.IsFalse(sErrorMsg == "");
            Assert.IsNull(oList);
        }

        [Test]
        public void getMaximumUsers()
        {
            string sErrorMsg = "";
            oAllocation.setCurrentApp("ss4", 1, csEngineConstants.LS_APPLICATION.TRADE, ref sErrorMsg);
            Assert.IsTrue(sErrorMsg == "");
            // getMaximumUsers takes no error argument, so the only check possible is a
            // non-negative result.
            int iUserCount = oAllocation.getMaximumUsers();

            Assert.IsTrue(iUserCount >= 0); //shouldn't be negative
        }

        [Test]
        public void getInvalidMaximumUsers()
        {
            string sErrorMsg = "";
            oAllocation.setCurrentApp("NunitProduct", 1, csEngineConstants.LS_APPLICATION.TRADE, ref sErrorMsg);
            Assert.IsFalse(sErrorMsg == "");
            sErrorMsg = "";
            // With no valid application selected, the count must fall back to exactly zero.
            int iUserCount = oAllocation.getMaximumUsers();

            Assert.IsTrue(iUserCount == 0,"User Count should be 0");
        }

        [Test]
        public void getUsersLeft()
        {
            string sErrorMsg = "";
            oAllocation.setCurrentApp("ss4", 1, csEngineConstants.LS_APPLICATION.TRADE, ref sErrorMsg);
            Assert.IsTrue(sErrorMsg == "");
            int iUserCount = oAllocation.getUsersLeft();

            Assert.IsTrue(iUserCount >= 0); //shouldn't be negative
        }

        [Test]
        public void getInvalidUsersLeft()
        {
            string sErrorMsg = "";
            oAllocation.setCurrentApp("NunitProduct", 1, csEngineConstants.LS_APPLICATION.TRADE, ref sErrorMsg);
            Assert.IsFalse(sErrorMsg == "");
            // Not resetting the message is harmless here, because getUsersLeft reports only
            // through its return value.
            int iUserCount = oAllocation.getUsersLeft();

            Assert.IsTrue(iUserCount == 0); 
        }
    }
}
