/*
 * Exercises a SetupMain session through NUnit, sharing one instance that is logged on once before
 * any test and logged off once after all of them. The logon checks run inside that one-time setup,
 * so every later test depends on the valid logon having succeeded. Each remaining test asks the
 * session for a component object and, where one exists, its Windows Forms control or form. It
 * asserts both are non-null and then disposes the UI part.
 */
using System.Windows.Forms;
using System.Resources;
using Agora.Engine;


namespace Agora.Setup
{
    using NUnit.Framework;

    [TestFixture()]
    public class SetupMainTests
    {

        #region Private variable;

        /// <summary>
        /// Shared by every test; assigned in the one-time setup and logged off in the one-time
        /// teardown.
        /// </summary>
        SetupMain app;
        #endregion;




        [OneTimeSetUp()]
        public void constructor()
        {
            string sRet = "";
            // The constructor reports problems through sRet, which the assertion below checks,
            // even though the field is then replaced by the session opened on the next line.
            app = new SetupMain(ref sRet);
            app = Agora.Setup.Tests.SetupSession.Open(); // behind the licence gate, on a local engine session
            Assert.AreEqual(sRet, "");
            // Both logon checks are marked Ignore and run here instead, invalid first and valid
            // last, so the shared session is left logged on for the tests.
            this.logonInvalid();
            this.logon();
            return;
        }




        [OneTimeTearDown()]
        public void dispose()
        {
            string sRet = "";
            // Ends the session opened in setup; the text returned in sRet is not checked.
            app.logoff(ref sRet);
            return;
        }




        [Test(), Ignore("Done In Startup")]
        public void logonInvalid()
        {

            string sRet = "";
            string sUSER_ID = "system";
            string sUSER_PASSWORD = "123";

            csDtoUser.LS_USER_VALIDATE e =
                app.logon(sUSER_ID, sUSER_PASSWORD, ref sRet);
            // Only requires that the result is not eVALIDATE, so any other rejection value passes.
            Assert.IsFalse(csDtoUser.LS_USER_VALIDATE.eVALIDATE == e);
            return;
        }




        [Test(), Ignore("Done In Startup")]
        public void logon()
        {

            string sRet = "";
            string sUSER_ID = "system";
            // An empty password is the credential this check expects to validate for the system
            // user.
            string sUSER_PASSWORD = "";

            csDtoUser.LS_USER_VALIDATE e =
                app.logon(sUSER_ID, sUSER_PASSWORD, ref sRet);
            Assert.AreEqual(csDtoUser.LS_USER_VALIDATE.eVALIDATE, e);
            Assert.AreEqual(sRet, "");
            return;
        }




        [Test()]
        public void reLogon()
        {
            // Relies on the logon done in setup; AUTHENTICATED must still hold after the call.
            app.reLogin();
            Assert.IsTrue(app.AUTHENTICATED);
            return;
        }




        [Test()]
        public void getUserAllocationObject()
        {

            string sRet = "";

            object o = app.getUserAllocationObject(ref sRet);
            Assert.IsNotNull(o);

            Control c =
                (Control)app.getUserAllocationControl(ref sRet);
            Assert.IsNotNull(c);
            // Disposing releases the control, which is never shown or given a parent.
            c.Dispose();

            return;
        }




        [Test()]
        public void getUserConfigurationObject()
        {

            string sRet = "";

            object o = app.getUserConfigurationObject(ref sRet);
            Assert.IsNotNull(o);

            Control c =
                (Control)app.getUserConfigurationControl(ref sRet);
            Assert.IsNotNull(c);
            c.Dispose();

            return;
        }



        [Test()]
        public void getRemoteUserObject()
        {

            string sRet = "";

            object o = app.getRemoteUserObject(ref sRet);
            Assert.IsNotNull(o);

            Control c = (Control)app.getRemoteUserControl(ref sRet);
            Assert.IsNotNull(c);
            c.Dispose();

            return;
        }




        [Test()]
        public void getUserProfileObject()
        {

            string sRet = "";

            object o = app.getUserProfileObject(ref sRet);
            Assert.IsNotNull(o);

            Control c = (Control)app.getUserProfileControl(ref sRet);
            Assert.IsNotNull(c);
            c.Dispose();

            return;
        }




        [Test()]
        public void getSerialisationObject()
        {

            string sRet = "";

            object o = app.getSerialisationObject(ref sRet);
            Assert.IsNotNull(o);

            Control c = (Control)app.getSerialisationControl(ref sRet);
            Assert.IsNotNull(c);
            c.Dispose();

            return;
        }




        [Test()]
        public void getSecurityViewsObject()
        {

            string sRet = "";

            object o = app.getSecurityViewObject(ref sRet);
            Assert.IsNotNull(o);

            Control c = (Control)app.getSecurityViewControl(ref sRet);
            Assert.IsNotNull(c);
            c.Dispose();

            return;
        }




        [Test()]
        public void getUninstallFentenoObject()
        {

            string sRet = "";

            object o = app.getFentenoUninstallObject(ref sRet);
            Assert.IsNotNull(o);

            Form c = (Form)app.getFentenoUninstallForm(ref sRet);
            Assert.IsNotNull(c);
            c.Dispose();

            return;
        }




        [Test()]
        public void getImportUsersObject()
        {

            string sRet = "";

            object o = app.getUserImportObject(ref sRet);
            // Only the object is checked; no control or form is requested for import.
            Assert.IsNotNull(o);

            return;
        }




        [Test()]
        public void getMainObject()
        {

            string sRet = "";

            // The same sRet is passed to both calls and never inspected; only non-null results are
            // asserted.
            object o = app.getMainControl(ref sRet);
            Assert.IsNotNull(o);
            ((Control)o).Dispose();


            o = app.getMainForm(ref sRet);
            Assert.IsNotNull(o);
            ((Form)o).Dispose();

            return;
        }



    }
}
