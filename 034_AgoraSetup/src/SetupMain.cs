/*
 * Runs the engine session for the setup application and is the one gate through which its screens
 * are obtained. A caller starts a session through SessionStart or the server dialog, then logs on
 * through logon, logon2 or the logon dialog. Until that sets the authenticated flag, and for most
 * getters the admin flag too, every getter refuses with a not-logged-on message. Helper objects
 * are created lazily and cached in fields; they share the engine object and one Utilities
 * instance, and each receives the current form icon when fetched. createMenu builds a tagged menu
 * strip; setMenuEventHandlers routes its clicks through tmi_Click to runActionEvent, which
 * dispatches each tag to the cached helpers or the main control.
 */
using System;
using System.Drawing;
using Agora.Gateway;
using Agora.Engine;
using Agora.CommonUI;
using System.Windows.Forms;

namespace Agora.Setup
{
	public class SetupMain
	{
		/// <summary>
		/// Engine entry point created in the constructor; every session, logon, culture and helper
		/// call goes through this one instance, and every cached helper is built from it.
		/// </summary>
		internal csAgora oAgora;
        /// <summary>
        /// Becomes true only when a validation result is ls_ok or the logon dialog succeeds; logoff
        /// sets it false, and every getter checks it before creating anything.
        /// </summary>
        private bool authenticated = false;
        /// <summary>
        /// True only after the template-name validation or the logon dialog succeeded; a logon that
        /// passes only by user code leaves it false, which still opens the UserConfiguration
        /// getters but none of the other gated getters.
        /// </summary>
        private bool isAdminLoggedOn = false;
        /// <summary>
        /// Single Utilities shared by the helpers built below; the set*Changed methods signal
        /// changes through it.
        /// </summary>
        internal Utilities oUtilities = null;
        /// <summary>
        /// Lazily created helper caches, null until first fetched after logon; reLogin sets most of
        /// them back to null so they are rebuilt in the restarted session.
        /// </summary>
        private UserAllocation oUserAllocation = null;
        private UserConfiguration oUserConfiguration = null;
        private UserRemote oUserRemote = null;
        private UserProfile oUserProfile = null;
        private Serialisation oSerialisation = null;
        private SecurityViews oSecurityView = null;
        private FentenoUninstall oFentenoUninstall = null;
        private DataLink oDataLink = null;
        private Logging oLogging = null;
        private UserImport oUserImport = null;
        /// <summary>
        /// Main control built once by getMainControl; runActionEvent reaches the tree and the user
        /// and profile actions through it, so it must exist before any menu action other than QUIT
        /// or FENTENO_UNINSTALL runs.
        /// </summary>
        private ctlSetupMain oMain = null;
        /// <summary>
        /// Server address and client are stored by SessionStart so reLogin can reopen the session
        /// with the same values.
        /// </summary>
        public string url = "";
        private string client = "";
        /// <summary>
        /// Credentials are stored after a logon so reLogin can validate again without prompting;
        /// loginForm fills the password from the admin record.
        /// </summary>
        private string userName = "";
        private string password = "";
        internal string nUnitURL = "LocalClient";
        /// <summary>
        /// Strip built by createMenu; setMenuEventHandlers and clearMenuEventHandlers walk it, so
        /// createMenu must run before either.
        /// </summary>
        private MenuStrip menu = null;

        public csCulture oCulture;
        public csLibrary oLibrary;
        /// <summary>
        /// Pushed onto each helper when it is fetched; if it is still null when a main form is
        /// built, it takes that form's own icon.
        /// </summary>
        public Icon formIcon = null;

        // basic constructor
        public SetupMain(ref string err)
		{
			// err is cleared here, and nothing else in the constructor writes to it.
			err = "";
			oAgora = new csAgora();

            // Culture and library are read from the engine object, so translation and the Mono
            // check follow its state; Utilities is built from both the engine and the library.
            oCulture = oAgora.Culture;
            oLibrary = oAgora.Library;
            oUtilities = new Utilities(oAgora, oLibrary);
        }

        // session started
        public bool isSessionStarted()
        {
            // Reads the engine's own session flag, so the result also reflects sessions started or
            // shut down directly through oAgora.
            return oAgora.System.SessionActive;
        }
        // start session
        public void SessionStart(ref string err, string url, string client)
        {
            // Stored for reLogin, which restarts the session with the same url and client.
            this.url = url;
            this.client = client;
            oAgora.System.SessionStart(csEngineConstants.LS_APPLICATION.LS_SETUP, ref err, url, client);
            if (err != "")
            {
                // An empty err means the session started. On Mono the engine text is replaced by a
                // fixed English message; elsewhere the translated critical-error text goes in
                // front, so engine text "E" becomes the translation of @ERR_CRITCL_MSG followed
                // directly by "E".
                if (this.oLibrary.IsMONO)
                {
                    err = "Unknown critical error encountered.";
                }
                else
                {
                    err = this.oCulture.TransMesPlus("@ERR_CRITCL_MSG") + err;
                }
            }
        }
        // seesion start form
        public bool SessionStartForm()
        {
            string err = "";

            try
            {
                // The dialog receives this object and can call SessionStart itself; the result
                // here is decided only by how the dialog closes.
                frmServer oForm = new frmServer(this, oLibrary.IsMONO);
                System.Windows.Forms.Form Frm = oForm;
                // On Mono a notice box is shown instead of translating; elsewhere TransWindowsForm
                // translates the form's texts, and it takes a Form by reference, hence the Frm
                // alias.
                if (oLibrary.IsMONO)
                {
                    System.Windows.Forms.MessageBox.Show("(This is on MONO)");
                }
                else
                {
                    oAgora.Culture.TransWindowsForm(ref Frm);
                }
                // Cancel counts as no session chosen; any other dialog result counts as success.
                if (oForm.ShowDialog() == System.Windows.Forms.DialogResult.Cancel)
                {
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                // The message goes into a local string and is not returned, so the caller only
                // sees false.
                err = ex.Message + " - " + err;
                return false;
            }
        }
        // authenticated
        public bool AUTHENTICATED
        {
            // Read-only view of the flag set by the logon methods and reLogin and cleared by
            // logoff.
            get { return authenticated; }
        }

		// logoff
		public void logoff(ref string err)
		{
			// Logs the stored user off first and then shuts down the session, both writing to the
			// same err; authenticated is cleared only if neither call throws.
			try
			{
				string lastLogon = "";
				oAgora.Users.Logoff(userName, ref err, ref lastLogon);
				oAgora.System.SessionShutdown(ref err);
				authenticated = false;
			}
			catch (Exception logoffError)
			{
				// Exceptions become err text instead of propagating to the caller.
				err = logoffError.Message;
			}
		}
		// logon
		public csDtoUser.LS_USER_VALIDATE logon(string usr, string pwd, ref string err)
		{
			try
			{
				csDtoUser.LS_USER_VALIDATE valid = csDtoUser.LS_USER_VALIDATE.ls_invalid_unknown;
				string badInfo = "";
				string lastLogon = "";
				csDtoUser.LS_USER_VALIDATE_MODE mode = csDtoUser.LS_USER_VALIDATE_MODE.validate_template_name;
                // First pass validates the credentials as a template name. Example: an admin
                // template name returns ls_ok, so authenticated and isAdminLoggedOn both become
                // true.
                valid = oAgora.Users.Logon(usr, pwd, mode , 0, ref badInfo, ref lastLogon);
                authenticated = (valid == csDtoUser.LS_USER_VALIDATE.ls_ok);
                // only worried about admin user during setup
                isAdminLoggedOn = authenticated;

                // Second pass tries the same credentials as a user code. If only this pass returns
                // ls_ok, authenticated becomes true below but isAdminLoggedOn stays false.
                if (!authenticated)
                {
                    // try user code
                    valid = oAgora.Users.Logon(usr, pwd, csDtoUser.LS_USER_VALIDATE_MODE.validate_user_code, 0, ref badInfo, ref lastLogon);
                }
				// see if authenticated
				authenticated = (valid == csDtoUser.LS_USER_VALIDATE.ls_ok);
				// get logged on user name
				userName = usr;
				// Name and password are stored even when both passes failed.
				password = pwd;
				// The engine's Fenteno system starts only after a successful pass; its errors land
				// in err, while the validation result is still what the method returns.
				if (authenticated)
				{
					// start fenteno utilities only if authenticated
					oAgora.Fenteno.System.Start(ref err);
				}
				// return result of logon
				return valid;
			}
			catch (Exception logonError)
			{
				// Any exception returns ls_type_invalid, a value distinct from the
				// ls_invalid_unknown starting value.
				err = logonError.Message;
				return csDtoUser.LS_USER_VALIDATE.ls_type_invalid;
			}

		}
        /// <summary>
        /// Same two validation passes and the same side effects as logon. It returns true whenever
        /// no exception occurs, even for rejected credentials, so the validation outcome can only
        /// be read through AUTHENTICATED.
        /// </summary>
        public bool logon2(string usr, string pwd, ref string err)
        {
            try
            {
                csDtoUser.LS_USER_VALIDATE valid = csDtoUser.LS_USER_VALIDATE.ls_invalid_unknown;
                string badInfo = "";
                string lastLogon = "";
                csDtoUser.LS_USER_VALIDATE_MODE mode = csDtoUser.LS_USER_VALIDATE_MODE.validate_template_name;
                valid = oAgora.Users.Logon(usr, pwd, mode, 0, ref badInfo, ref lastLogon);
                authenticated = (valid == csDtoUser.LS_USER_VALIDATE.ls_ok);
                // only worried about admin user during setup
                isAdminLoggedOn = authenticated;

                if (!authenticated)
                {
                    // try user code
                    valid = oAgora.Users.Logon(usr, pwd, csDtoUser.LS_USER_VALIDATE_MODE.validate_user_code, 0, ref badInfo, ref lastLogon);
                }
                // see if authenticated
                authenticated = (valid == csDtoUser.LS_USER_VALIDATE.ls_ok);
                // get logged on user name
                userName = usr;
                password = pwd;
                if (authenticated)
                {
                    // start fenteno utilities only if authenticated
                    oAgora.Fenteno.System.Start(ref err);
                }
                // return result of logon
                return true;
            }
            catch (Exception logonError)
            {
                err = logonError.Message;
                // Only an exception produces false.
                return false;
            }

        }
        // logon form
        public bool loginForm(ref string err)
        {
            try
            {

                // The dialog receives the engine by reference and validates by template name
                // itself; its boolean result sets both flags.
                UserLogon oLogon = new UserLogon(ref oAgora);
                if (oLibrary.IsMONO)
                {
                    // On Mono the dialog title is the literal "SETUP"; elsewhere it is the
                    // translated @SETUP key.
                    authenticated = oLogon.Show("SETUP", csDtoUser.LS_USER_VALIDATE_MODE.validate_template_name, true);
                }
                else
                {
                    authenticated = oLogon.Show(oCulture.TransMesPlus("@SETUP"), csDtoUser.LS_USER_VALIDATE_MODE.validate_template_name, true);
                }
                // only worried about admin user during setup
                isAdminLoggedOn = authenticated;
                // On failure the method returns before any lookup, so userName and password keep
                // their earlier values.
                if (!authenticated)
                {
                    return authenticated;
                }
                // get logged on user name
                userName = oAgora.Users.LogonUserCode;
                // After success the engine's logon user code becomes the name, and the password is
                // read from the matching admin record so that reLogin can reuse it.
                password = oAgora.Users.FindAdmin(userName).Password.Password;
                if (authenticated)
                {
                    // start fenteno utilities only if authenticated
                    oAgora.Fenteno.System.Start(ref err);
                }
                // return result of logon
                return authenticated;
            }
            catch (Exception logonError)
            {
                // The exception message goes in front of any text that the Fenteno start has
                // already written to err.
                err = logonError.Message + " - " + err;
                return false;
            }
        }
        // re-login on language change
        public void reLogin()
        {
            // Errors from the session and logon steps below are collected in this local and are
            // not passed to the caller.
            string err = "";
            string lastLogon = "";
            string badInfo = "";

            // clear cached objects
            oCulture = null;
            // The culture and eight cached helpers are dropped so the next getter builds fresh
            // ones in the restarted session; oDataLink, oLogging and oMain keep their instances.
            oSecurityView = null;
            oFentenoUninstall = null;
            oSerialisation = null;
            oUserAllocation = null;
            oUserConfiguration = null;
            oUserImport = null;
            oUserProfile = null;
            oUserRemote = null;

            // logoff and restart session
            oAgora.System.SessionShutdown(ref err);
            // Restarts the session with the url and client stored by SessionStart; only the
            // session is shut down first, and no user logoff is called.
            oAgora.System.SessionStart(csEngineConstants.LS_APPLICATION.LS_SETUP, ref err, url, client);
            // Validates the stored credentials again by template name only; isAdminLoggedOn keeps
            // its previous value.
            csDtoUser.LS_USER_VALIDATE valid = oAgora.Users.Logon(userName, password, csDtoUser.LS_USER_VALIDATE_MODE.validate_template_name, 0, ref badInfo, ref lastLogon);
            authenticated = (valid == csDtoUser.LS_USER_VALIDATE.ls_ok);
            // The culture is read from the engine last, and oCulture is null until this line, so
            // nothing above it may translate.
            oCulture = oAgora.Culture;
        }
        // get UserAllocation
        public UserAllocation getUserAllocationObject(ref string err)
        {
            err = "";
            // Gated getters follow this pattern: refuse with the translated not-logged-on text and
            // return null unless both flags are set, create the helper once, return null if its
            // constructor wrote err, and otherwise return the cached instance.
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserAllocation == null)
            {
                // The field is assigned before err is checked, so after a failed construction a
                // later call finds it non-null and returns it without building it again.
                oUserAllocation = new UserAllocation(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            // The icon is applied on every fetch, so a setIcon call made after the first fetch
            // reaches the cached helper the next time it is fetched.
            oUserAllocation.setIcon(formIcon);

            return oUserAllocation;
        }
        public frmUserAllocation getUserAllocationForm(ref string err)
        {
            // The allocation form needs both the allocation and the serialisation helpers, so both
            // caches are filled; a failure in either returns null with that err.
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserAllocation == null)
            {
                oUserAllocation = new UserAllocation(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            if (oSerialisation == null)
            {
                oSerialisation = new Serialisation(oAgora, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            // A new form is built on each call around the shared cached helpers, and no icon is
            // set on it here.
            return new frmUserAllocation(oUserAllocation, oSerialisation);
        }
        public ctlUserAllocation getUserAllocationControl(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserAllocation == null)
            {
                oUserAllocation = new UserAllocation(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            // A new control is built on each call; its constructor may write err, which the caller
            // receives alongside a non-null control.
            return new ctlUserAllocation(oUserAllocation, ref err);
        }

        // get UserConfiguration
        public UserConfiguration getUserConfigurationObject(ref string err)
        {
            err = "";
            // Only authenticated is checked, so a user logged on by user code can get here; the
            // admin flag is passed into the helper instead of gating it. On Mono the refusal text
            // is fixed English.
            if (!authenticated)
            {
                if (oLibrary.IsMONO)
                {
                    err = "Not Logged On";
                }
                else
                {
                    err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                }
                return null;
            }
            if (oUserConfiguration == null)
            {
                // The admin flag is captured at first creation, and the cached instance keeps it
                // until reLogin drops the cache.
                oUserConfiguration = new UserConfiguration(oAgora, oUtilities, this.oLibrary, isAdminLoggedOn, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            oUserConfiguration.setIcon(formIcon);

            return oUserConfiguration;
        }
        public ctlUserConfiguration getUserConfigurationControl(ref string err)
        {
            err = "";
            if (!authenticated)
            {
                if (oLibrary.IsMONO)
                {
                    err = "Not Logged On";
                }
                else
                {
                    err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                }
                return null;
            }
            if (oUserConfiguration == null)
            {
                oUserConfiguration = new UserConfiguration(oAgora, oUtilities, this.oLibrary, isAdminLoggedOn, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            return new ctlUserConfiguration(oUserConfiguration, false);
        }
        public void setUserChanged()
        {
            // Signals a user change through the shared Utilities; unlike the getters, it checks no
            // logon.
            this.oUtilities.setUsersChanged();
        }

        // get RemoteUser
        public UserRemote getRemoteUserObject(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserRemote == null)
            {
                oUserRemote = new UserRemote(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            oUserRemote.setIcon(formIcon);

            return oUserRemote;
        }
        public ctlUserRemote getRemoteUserControl(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserRemote == null)
            {
                oUserRemote = new UserRemote(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            return new ctlUserRemote(oUserRemote, false);
        }
        public ctlUserRemoteGroup getRemoteUserGroupControl(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserRemote == null)
            {
                oUserRemote = new UserRemote(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            // The group control uses the same cached UserRemote as the remote-user object and
            // control, so changes made through one are seen by the others.
            return new ctlUserRemoteGroup(oUserRemote);
        }
        public void setRemoteUserChanged()
        {
            // Signals a remote-user change through the shared Utilities, with no logon check.
            this.oUtilities.setRemoteChanged();
        }

        // get UserProfile
        public UserProfile getUserProfileObject(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserProfile == null)
            {
                // UserProfile is the only user helper here that is built with the library as well
                // as the engine and Utilities.
                oUserProfile = new UserProfile(oAgora, this.oUtilities, this.oLibrary, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            oUserProfile.setIcon(formIcon);

            return oUserProfile;
        }
        public ctlUserProfile getUserProfileControl(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserProfile == null)
            {
                oUserProfile = new UserProfile(oAgora, this.oUtilities, this.oLibrary, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            // The Mono flag is passed to the control, which then decides its own behaviour on that
            // platform.
            return new ctlUserProfile(oUserProfile, this.oLibrary.IsMONO);
        }
        public void setUserProfileChanged()
        {
            this.oUtilities.setProfilesChanged();
        }

        // get Serialisation
        public Serialisation getSerialisationObject(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oSerialisation == null)
            {
                oSerialisation = new Serialisation(oAgora, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            oSerialisation.setIcon(formIcon);

            return oSerialisation;
        }
        public frmSerialisation getSerialisationForm(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oSerialisation == null)
            {
                oSerialisation = new Serialisation(oAgora, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            // The form receives this object as well as the helper, and its constructor may write
            // err alongside the returned form.
            return new frmSerialisation(oSerialisation, this, ref err);
        }
        public ctlSerialisation getSerialisationControl(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oSerialisation == null)
            {
                oSerialisation = new Serialisation(oAgora, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            return new ctlSerialisation(oSerialisation, this, ref err);
        }

        // get SecurityView
        public SecurityViews getSecurityViewObject(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oSecurityView == null)
            {
                oSecurityView = new SecurityViews(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            oSecurityView.setIcon(formIcon);

            return oSecurityView;
        }
        public frmSecurityView getSecurityViewForm(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oSecurityView == null)
            {
                oSecurityView = new SecurityViews(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            // Unlike the other form getters, this one also pushes the icon onto the helper before
            // wrapping it in a new form.
            oSecurityView.setIcon(formIcon);

            return new frmSecurityView(oSecurityView);
        }
        public ctlSecurityView getSecurityViewControl(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oSecurityView == null)
            {
                oSecurityView = new SecurityViews(oAgora, oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            return new ctlSecurityView(oSecurityView, oLibrary.IsMONO, ref err);
        }

		// get FentenoUninstall
		public FentenoUninstall getFentenoUninstallObject(ref string err)
		{
			err = "";
			if (!authenticated || !isAdminLoggedOn)
			{
				err = oCulture.TransMesPlus("@LOGON_NOT_ON");
				return null;
			}
			if (oFentenoUninstall == null)
			{
				// FentenoUninstall is built from the engine alone, without the shared Utilities.
				oFentenoUninstall = new FentenoUninstall(oAgora, ref err);
				if (err != "")
				{
					return null;
				}
			}
			oFentenoUninstall.setIcon(formIcon);
			return oFentenoUninstall;
		}
		public frmFentenoUninstall getFentenoUninstallForm(ref string err)
		{
			err = "";
			if (!authenticated || !isAdminLoggedOn)
			{
				err = oCulture.TransMesPlus("@LOGON_NOT_ON");
				return null;
			}
			if (oFentenoUninstall == null)
			{
				oFentenoUninstall = new FentenoUninstall(oAgora, ref err);
				if (err != "")
				{
					return null;
				}
			}
			return new frmFentenoUninstall(oFentenoUninstall, ref err);
		}

		// get DataLink
		public DataLink getUpdateDataLinkObject(ref string err)
		{
			err = "";
			if (!authenticated || !isAdminLoggedOn)
			{
				err = oCulture.TransMesPlus("@LOGON_NOT_ON");
				return null;
			}
			if (oDataLink == null)
			{
				// Built with the engine, the shared Utilities and the library; reLogin does not
				// reset this cache.
				oDataLink = new DataLink(oAgora, oUtilities, oLibrary, ref err);
				if (err != "")
				{
					return null;
				}
			}

			oDataLink.setIcon(formIcon);

			return oDataLink;
		}

        // get Logging
        public Logging getLoggingObject(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                
                // On Mono the refusal text is fixed English; elsewhere it is translated.
                if (oLibrary.IsMONO)
                {
                    err = "Not Logged On";
                }
                else
                {
                    err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                }
                return null;
            }
            if (oLogging == null)
            {
                oLogging = new Logging(oAgora, oUtilities, this.oLibrary, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            oLogging.setIcon(formIcon);

            return oLogging;
        }

        // get UserImport
        public UserImport getUserImportObject(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserImport == null)
            {
                oUserImport = new UserImport(oAgora, this.oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }

            oUserImport.setIcon(formIcon);

            return oUserImport;
        }
        public frmUserImportWizard getUserImportForm(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            if (oUserImport == null)
            {
                oUserImport = new UserImport(oAgora, this.oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            // The import wizard needs the remote-user helper too; it shares the cache used by the
            // remote-user getters, so an instance built here is reused there.
            if (oUserRemote == null)
            {
                oUserRemote = new UserRemote(oAgora, this.oUtilities, ref err);
                if (err != "")
                {
                    return null;
                }
            }
            return new frmUserImportWizard(this.oUserImport, this.oUserRemote, ref err);
        }

        // update alrivik
        public frmUpdateAlrivik getUpdateFentenoForm(ref string err)
        {
            // err is not cleared first, so on success it keeps whatever the caller passed in; a
            // new update form is built from the engine on each call.
            if (!authenticated || !isAdminLoggedOn)
            {
                err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                return null;
            }
            return new frmUpdateAlrivik(oAgora);
        }

        // set form icon
        public void setIcon(Icon im)
        {
            // Only stores the icon; helpers pick it up the next time they are fetched, and main
            // forms use it when they are built.
            this.formIcon = im;
        }
        public ctlSetupMain getMainControl(ref string err, bool isConsole)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                if (oLibrary.IsMONO)
                {
                    err = "Not Logged On";
                }
                else
                {
                    err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                }
                return null;
            }
            // Built once; isConsole matters only on the first successful creation, and later calls
            // return the cached control whatever they pass.
            if (oMain == null)
            {
                oMain = new ctlSetupMain(this, ref err, isConsole);
                if (err != "")
                {
                    return null;
                }
            }
            return oMain;
        }
        public ctlSetupMain getMainControl(ref string err)
        {
            // Clears err and delegates with isConsole false.
            err = "";
            return getMainControl(ref err, false);
        }
        public frmSetupMain1 getMainForm(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                if (oLibrary.IsMONO)
                {
                    err = "Not Logged On";
                }
                else
                {
                    err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                }
                return null;
            }

            // getMainControl resets err and can return null with err set; that result is passed
            // straight into the form constructor.
            frmSetupMain1 frmSM= new frmSetupMain1(this, this.getMainControl(ref err), oLibrary.IsMONO);
            System.Windows.Forms.Form Frm = frmSM;
            if (oLibrary.IsMONO)
            {
                System.Windows.Forms.MessageBox.Show("(oLibrary.IsMONO)");
            }
            else
            {
                oCulture.TransWindowsForm(ref Frm);
            }
            // The first main form built without an icon supplies its own icon, which is then kept
            // and pushed to later helpers and forms.
            if (this.formIcon == null)
            {
                this.formIcon = frmSM.Icon;
            }
            frmSM.Icon = this.formIcon;

            return frmSM;
        }
        public frmSetupMainEvo1 getMainFormEvo1(ref string err)
        {
            err = "";
            if (!authenticated || !isAdminLoggedOn)
            {
                if (oLibrary.IsMONO)
                {
                    err = "Not Logged On";
                }
                else
                {
                    err = oCulture.TransMesPlus("@LOGON_NOT_ON");
                }
                return null;
            }

            // A new SetupMainCtrl is built on each call instead of the cached main control, and
            // err from its constructor is not checked before the form is created.
            SetupMainCtrl oSMC = new SetupMainCtrl(this, ref err);

            frmSetupMainEvo1 frmSM = new frmSetupMainEvo1(oSMC, oLibrary.IsMONO);
            System.Windows.Forms.Form Frm = frmSM;
            if (oLibrary.IsMONO)
            {
                System.Windows.Forms.MessageBox.Show("(oLibrary.IsMONO)");
            }
            else
            {
                oCulture.TransWindowsForm(ref Frm);
            }
            if (this.formIcon == null)
            {
                this.formIcon = frmSM.Icon;
            }
            frmSM.Icon = this.formIcon;

            return frmSM;
        }

        public MenuStrip createMenu()
		{
            // get menu strings
            csDtoTranslateList translate = new csDtoTranslateList();
            // The keys are added in a fixed order and translated in one TransKeysGet call, then
            // read back by position, so Item[n] matches the n-th Add counting from zero. Example:
            // @CLEAR_ALL is the seventeenth key added, so its text comes from Item[16]. Adding or
            // reordering a key means updating every index below.
            string trnFile = "@FILE";
            string trnUninstall = "@UNINSTALL_SV&";
            string trnExit = "@EXIT&";
            string trnAdd = "@ADD";
            string trnEdit = "@EDIT";
            string trnDelete = "@DELETE";
            string trnSerialisation = "@SERIALISATION";
            string trnSave = "@SAVE";
            string trnLoad = "@LOAD";
            string trnUsers = "@USERS";
            string trnClearUser = "@CLEAR_USER";
            string trnClearAllUser = "@CLEAR_ALL_USER";
            string trnUserAlloc = "@USER_ALLOC";
            string trnUserWizard = "@USER_WIZARD";
            string trnProfiles = "@PROFILES";
            string trnAssign = "@ASSIGN";
            string trnClearALL = "@CLEAR_ALL";

            translate.Add(trnFile);
            translate.Add(trnUninstall);
            translate.Add(trnExit);
            translate.Add(trnAdd);
            translate.Add(trnEdit);
            translate.Add(trnDelete);
            translate.Add(trnSerialisation);
            translate.Add(trnSave);
            translate.Add(trnLoad);
            translate.Add(trnUsers);
            translate.Add(trnClearUser);
            translate.Add(trnClearAllUser);
            translate.Add(trnUserAlloc);
            translate.Add(trnUserWizard);
            translate.Add(trnProfiles);
            translate.Add(trnAssign);
            translate.Add(trnClearALL);
            oCulture.TransKeysGet(ref translate);

            trnFile = translate.Item[0].Description;
            trnUninstall = translate.Item[1].Description;
            trnExit = translate.Item[2].Description;
            trnAdd = translate.Item[3].Description;
            trnEdit = translate.Item[4].Description;
            trnDelete = translate.Item[5].Description;
            trnSerialisation = translate.Item[6].Description;
            trnSave = translate.Item[7].Description;
            trnLoad = translate.Item[8].Description;
            trnClearALL = translate.Item[16].Description;
            trnUsers = translate.Item[9].Description;
            trnClearUser = translate.Item[10].Description;
            trnClearAllUser = translate.Item[11].Description;
            trnUserAlloc = translate.Item[12].Description;
            trnUserWizard = translate.Item[13].Description;
            trnProfiles = translate.Item[14].Description;
            trnAssign = translate.Item[15].Description;

            // create menu
            menu = new MenuStrip();
            ToolStrip bar = new ToolStrip();
            
            MenuItem item;
            System.Windows.Forms.ToolStripMenuItem submenuItem;

            // basic menu structure
            MenuItem topMenu = new MenuItem(trnFile);
            // Each entry is built as both a MenuItem and a ToolStripMenuItem; only the
            // ToolStripMenuItem entries go into the returned strip and carry the tags that
            // runActionEvent switches on.
            System.Windows.Forms.ToolStripMenuItem topMenu1 = new ToolStripMenuItem(trnFile);
            menu.Items.Add(topMenu1);
            // fenteno uninstall
            item = new MenuItem(trnUninstall);
            submenuItem = new ToolStripMenuItem(trnUninstall);
            // The Tag is the action name. It must match a case in runActionEvent, and a non-null
            // Tag is what makes setMenuEventHandlers attach the click handler.
            submenuItem.Tag = "FENTENO_UNINSTALL";
            topMenu1.DropDownItems.Add(submenuItem);
            // separator
            submenuItem = new ToolStripMenuItem("-");
            topMenu1.DropDownItems.Add(submenuItem);
            // exit
            item = new MenuItem(oCulture.TransMesPlus(trnExit));
            item.Shortcut = Shortcut.AltF4;
            item.ShowShortcut = true;
            submenuItem = new ToolStripMenuItem(trnExit);
            // Shortcuts in this strip are Alt+F4 quit, F7 serialisation edit, F2 user edit, F11
            // clear user, F8 allocation, F3 profile edit and F4 profile assign; check any new key
            // against these.
            submenuItem.ShortcutKeys = System.Windows.Forms.Keys.F4 | System.Windows.Forms.Keys.Alt;
            submenuItem.ShowShortcutKeys = true;
            submenuItem.Tag = "QUIT";
            topMenu1.DropDownItems.Add(submenuItem);

            // serialisation menu
            MenuItem serialMenu = new MenuItem(trnSerialisation);
            System.Windows.Forms.ToolStripMenuItem serialMenu1 = new ToolStripMenuItem(trnSerialisation);
            menu.Items.Add(serialMenu1);
            // edit serialisation details
            item = new MenuItem(trnEdit);
            item.Shortcut = Shortcut.F7;
            item.ShowShortcut = true;
            submenuItem = new ToolStripMenuItem(trnEdit);
            submenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7;
            submenuItem.ShowShortcutKeys = true;
            submenuItem.Tag = "SERIAL_EDIT";
            serialMenu1.DropDownItems.Add(submenuItem);
            // save serialisation details
            item = new MenuItem(trnSave);
            submenuItem = new ToolStripMenuItem(trnSave);
            submenuItem.Tag = "SERIAL_SAVE";
            serialMenu1.DropDownItems.Add(submenuItem);
            // load serialisation details
            item = new MenuItem(trnLoad);
            serialMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnLoad);
            submenuItem.Tag = "SERIAL_LOAD";
            serialMenu1.DropDownItems.Add(submenuItem);
            // separator
            item = new MenuItem("-");
            serialMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem("-");
            serialMenu1.DropDownItems.Add(submenuItem);
            // Clear All
            item = new MenuItem(trnClearALL);
            serialMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnClearALL);
            submenuItem.Tag = "SERIAL_CLEAR_ALL";
            serialMenu1.DropDownItems.Add(submenuItem);

            // users menu
            MenuItem usersMenu = new MenuItem(trnUsers);
            // The Add, Edit and Delete texts are used under both the Users and the Profiles menus;
            // only the Tag tells those actions apart.
            System.Windows.Forms.ToolStripMenuItem usersMenu1 = new ToolStripMenuItem(trnUsers);
            menu.Items.Add(usersMenu1);
            // add user
            item = new MenuItem(trnAdd);
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnAdd);
            submenuItem.Tag = "USER_ADD";
            usersMenu1.DropDownItems.Add(submenuItem);
            // edit user
            item = new MenuItem(trnEdit);
            item.Shortcut = Shortcut.F2;
            item.ShowShortcut = true;
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnEdit);
            submenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2;
            submenuItem.ShowShortcutKeys = true;
            submenuItem.Tag = "USER_EDIT";
            usersMenu1.DropDownItems.Add(submenuItem);
            // delete user
            item = new MenuItem(trnDelete);
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnDelete);
            submenuItem.Tag = "USER_DELETE";
            usersMenu1.DropDownItems.Add(submenuItem);
            // separator
            item = new MenuItem("-");
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem("-");
            usersMenu1.DropDownItems.Add(submenuItem);
            // clear serial user limit
            item = new MenuItem(trnClearUser);
            item.Shortcut = Shortcut.F11;
            item.ShowShortcut = true;
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnClearUser);
            submenuItem.ShortcutKeys = System.Windows.Forms.Keys.F11;
            submenuItem.ShowShortcutKeys = true;
            submenuItem.Tag = "USER_CLEAR";
            usersMenu1.DropDownItems.Add(submenuItem);
            // clear ALL serial user limit
            item = new MenuItem(trnClearAllUser);
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnClearAllUser);
            submenuItem.Tag = "USER_CLEARALL";
            usersMenu1.DropDownItems.Add(submenuItem);
            // separator
            item = new MenuItem("-");
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem("-");
            usersMenu1.DropDownItems.Add(submenuItem);
            // user allocation
            item = new MenuItem(trnUserAlloc);
            item.Shortcut = Shortcut.F8;
            item.ShowShortcut = true;
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnUserAlloc);
            submenuItem.Tag = "USER_ALLOC";
            submenuItem.ShortcutKeys = System.Windows.Forms.Keys.F8;
            submenuItem.ShowShortcutKeys = true;
            usersMenu1.DropDownItems.Add(submenuItem);
            // user wizard
            item = new MenuItem(trnUserWizard);
            usersMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnUserWizard);
            submenuItem.Tag = "USER_WIZARD";
            usersMenu1.DropDownItems.Add(submenuItem);

            // profiles menu
            MenuItem profilesMenu = new MenuItem(trnProfiles);
            System.Windows.Forms.ToolStripMenuItem profilesMenu1 = new ToolStripMenuItem(trnProfiles);
            menu.Items.Add(profilesMenu1);
            // add profile
            item = new MenuItem(trnAdd);
            profilesMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnAdd);
            submenuItem.Tag = "PROFILE_ADD";
            profilesMenu1.DropDownItems.Add(submenuItem);
            // edit profile
            item = new MenuItem(trnEdit);
            item.Shortcut = Shortcut.F3;
            item.ShowShortcut = true;
            profilesMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnEdit);
            submenuItem.ShortcutKeys = System.Windows.Forms.Keys.F3;
            submenuItem.ShowShortcutKeys = true;
            submenuItem.Tag = "PROFILE_EDIT";
            profilesMenu1.DropDownItems.Add(submenuItem);
            // delete profile
            item = new MenuItem(trnDelete);
            profilesMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnDelete);
            submenuItem.Tag = "PROFILE_DELETE";
            profilesMenu1.DropDownItems.Add(submenuItem);
            // assign profile
            item = new MenuItem(trnAssign);
            item.Shortcut = Shortcut.F4;
            item.ShowShortcut = true;
            profilesMenu.MenuItems.Add(item);
            submenuItem = new ToolStripMenuItem(trnAssign);
            submenuItem.ShortcutKeys = System.Windows.Forms.Keys.F4;
            submenuItem.ShowShortcutKeys = true;
            submenuItem.Tag = "PROFILE_ASSIGN";
            profilesMenu1.DropDownItems.Add(submenuItem);

            // The same strip is also kept in the menu field, which the handler methods below
            // iterate.
            return menu;
        }

        internal void setMenuEventHandlers()
        {
            // Walks two levels, the top menus and their drop-down entries; every entry createMenu
            // adds is a ToolStripMenuItem, so the casts hold. Each tagged entry gets tmi_Click,
            // and calling this twice attaches it twice.
            foreach (System.Windows.Forms.ToolStripMenuItem menus in menu.Items)
            {
                foreach (System.Windows.Forms.ToolStripMenuItem submenus in menus.DropDownItems)
                {
                    if (submenus.Tag != null)
                    {
                        submenus.Click += new System.EventHandler(this.tmi_Click);
                    }
                }
            }
        }
        internal void clearMenuEventHandlers()
        {
            foreach (System.Windows.Forms.ToolStripMenuItem menus in menu.Items)
            {
                foreach (System.Windows.Forms.ToolStripMenuItem submenus in menus.DropDownItems)
                {
                    if (submenus.Tag != null)
                    {
                        // Removing a newly created delegate works because delegates for the same
                        // method on the same object compare equal; each call removes one
                        // attachment per entry.
                        submenus.Click -= new System.EventHandler(this.tmi_Click);
                    }
                }
            }
        }
        private void tmi_Click(object sender, EventArgs e)
        {
            // The sender is the clicked entry, and its Tag string selects the action.
            System.Windows.Forms.ToolStripMenuItem item = (System.Windows.Forms.ToolStripMenuItem)sender;
            this.runActionEvent((string)item.Tag);
        }
        private void runActionEvent(string eventName)
        {
            // Each failing step below throws with err as its message, and the catch displays err
            // rather than the exception's own message.
            string err = "";

            try
            {

                Serialisation o = null;
                frmFentenoUninstall frmSU;
                frmUserImportWizard frmUIW;

                // process action
                switch (eventName)
                {
                    // Logs off and then ends the application message loop; errors from logoff are
                    // not displayed.
                    case "QUIT":
                        // actions for logoff and termination
                        logoff(ref err);
                        // shutdown application
                        Application.Exit();
                        break;
                    case "FENTENO_UNINSTALL":
                        // The uninstall form is shown modally first; any err written while
                        // building it is raised afterwards.
                        frmSU = this.getFentenoUninstallForm(ref err);
                        frmSU.ShowDialog();
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "SERIAL_EDIT":
                        // Selecting the serialisation node in the main control's tree is the whole
                        // edit action; return and break end this method the same way here.
                        oMain.selectTreeNode("SETUP/SERIAL");
                        return;
                    case "SERIAL_SAVE":
                        // Save and load first move the tree to the serialisation node and then act
                        // on the cached helper, which writes to or reads from disk; false is
                        // passed as the load's first argument.
                        oMain.selectTreeNode("SETUP/SERIAL");
                        o = this.getSerialisationObject(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        o.writeSerialisationToDisk(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "SERIAL_LOAD":
                        oMain.selectTreeNode("SETUP/SERIAL");
                        o = this.getSerialisationObject(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        o.readSerialisationFromDisk(false, ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "SERIAL_CLEAR_ALL":
                        // Asks for Yes/No confirmation using text from the main control's culture.
                        // On Yes it clears all serialisation and calls reLogin, which drops the
                        // cached helpers and restarts the session.
                        o = this.getSerialisationObject(ref err);
                        if (System.Windows.Forms.MessageBox.Show(oMain.oCulture.TransMes("@CLEAR_ALL%?", "@SERIAL_DETAILS", "", "", ""),
                            oMain.oCulture.TransMesPlus("@CLEAR_ALL"), System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                        {
                            o.serialisationClearAll(true);
                            this.reLogin();
                        }
                        break;
                    case "USER_ADD":
                        // User and profile actions are delegated to the main control; each reports
                        // through err, which is raised for display.
                        oMain.addUser(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "USER_EDIT":
                        oMain.editUser(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "USER_DELETE":
                        oMain.deleteUser(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "USER_CLEAR":
                        oMain.clearUser(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "USER_CLEARALL":
                        oMain.clearAllUser(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "USER_ALLOC":
                        // The allocation action only moves the tree selection to the allocation
                        // node.
                        oMain.selectTreeNode("SETUP/ALLOCATION");
                        break;
                    case "USER_WIZARD":
                        oMain.selectTreeNode("SETUP/USERS");
                        // The wizard is built from the import and remote-user helpers; a build
                        // error is raised before the dialog is shown.
                        frmUIW = this.getUserImportForm(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        frmUIW.ShowDialog();
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "PROFILE_ADD":
                        oMain.addProfile(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "PROFILE_EDIT":
                        oMain.editProfile(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "PROFILE_DELETE":
                        oMain.deleteProfile(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                    case "PROFILE_ASSIGN":
                        oMain.assignProfile(ref err);
                        if (err != "")
                        {
                            throw new Exception(err);
                        }
                        break;
                }
            }
            catch (Exception)
            {
                // One message box with the fixed title "Setup Error" shows the err text. A tag
                // with no matching case falls through the switch and does nothing.
                System.Windows.Forms.MessageBox.Show(err, "Setup Error");
            }
        }
    }
}
