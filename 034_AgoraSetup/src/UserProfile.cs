/*
 * Connects setup screens to the profile store. List, fetch, add, update and delete calls go to the
 * Utilities object, while product checks, table lists and user queries go to the Agora gateway.
 * Each successful change starts a reload of the profile list on a new thread, and
 * profileListChanged is raised when Utilities reports the load complete. Most calls report
 * failures through a ref string plus a false or null result rather than by throwing. The class
 * also builds the profile edit forms and issues time-based numeric IDs.
 */
using System;
using Agora.Gateway;
using Agora.Setup;
using Agora.Engine;
using System.Windows.Forms;
using Agora.Setup.ProfileWrapper;
using System.Threading;
using System.Drawing;

namespace Agora.Setup
{

    public class UserProfile
    {
        /// <summary>
        /// Raised by setProgressMessage with the text to show.
        /// </summary>
        internal event UserProfileProgressMessageEventHandler setProgressMessageFire;

        /// <summary>
        /// Raised from the handler that runs when Utilities finishes the load started by
        /// refreshProfileList.
        /// </summary>
        public event ProfileListEventHandler profileListChanged;

        private csAgora oAgora;
        private Utilities oUtilities;
        private csLibrary oLibrary;

        public csCulture oCulture;
        public Icon icon;
        
        /// <summary>
        /// Failures are reported through err instead of being thrown. Assignment order matters: if
        /// oAgora is null, reading Culture throws after oAgora has been stored, so oUtilities and
        /// oLibrary stay unset.
        /// </summary>
        internal UserProfile(csAgora oAgora, Utilities oUtilities, csLibrary oLibrary, ref string err)
        {
            try
            {
                this.oAgora = oAgora;
                oCulture = oAgora.Culture;
                this.oUtilities = oUtilities;
                this.oLibrary = oLibrary;
            }
            catch (Exception ex)
            {
                err = ex.Message;
                return;
            }
        }

        public void setIcon(Icon i)
        {
            this.icon = i;
        }

        #region this next bunch of functions is a compatibility layer for GUI developers
        /// <summary>
        /// The bool result of updateProfile is dropped, so callers judge success only from err.
        /// </summary>
        public void updateUserProfile(csDtoUserProfileItem profile, ref string err)
        {
            updateProfile(profile, ref err);
        }
        public void addUserProfile(csDtoUserProfileItem profile, ref string err)
        {
            addProfile(profile, ref err);
        }
        public void deleteUserProfile(string code, ref string err)
        {
            removeProfile(code, ref err);
        }

        /// <summary>
        /// Fills both arrays in parallel, so userIDs[i] and userNames[i] come from the same row.
        /// err is cleared first.
        /// </summary>
        public void getProductUserLists(string product, ref string[] userIDs, ref string[] userNames, ref string err)
        {
            err = "";
            try
            {
                //1.  Check for product existance
                csDtoProductItem[] products = this.oAgora.Fenteno.Product.ListGet().Item;
                bool isValid = false;
                for (int i = 0; i < products.Length; i++)
                {
                    // The comparison is case-insensitive through ToLower, so "Sales" matches a
                    // product coded "SALES".
                    if (products[i].Code.ToLower() == product.ToLower()) 
                    { 
                        isValid = true;
                        break;
                    }
                }
                if (!isValid) 
                {
                    userIDs = new string[0];
                    userNames = new string[0];
                    err = oCulture.TransMes("@NOT_FOUND%", "@PRODUCT", product, "", "", "");
                    return; 
                }
                //2.  With the recordset get ListBox Items
                string query = "SELECT * FROM [VISION.SYSUSERS] WHERE [/SYSUSERS/Product]='" + product.Replace("'", "''") + "'";
                // The product text was put into the SQL with each single quote doubled, so ab'c
                // becomes ab''c inside the literal.
                csDtoRecordSet rs = new csDtoRecordSet();
                csDtoQueryFeedBackList qColFeedback = null;
                qColFeedback = this.oAgora.Fenteno.Query.ExecuteSQL(query, ref rs);
                // Any feedback item counts as failure. The first item's UserMessage becomes the
                // exception text and, through the catch, the returned err.
                if (qColFeedback != null && qColFeedback.Item != null) { 
                    throw new Exception(qColFeedback.Item[0].UserMessage);
                }
                // A null Item means no rows. Both arrays come back empty and err stays empty.
                if (rs.Item == null) 
                {
                    userIDs = new string[0];
                    userNames = new string[0];
                    return; 
                }
                userIDs = new string[rs.Item.Length];
                userNames = new string[rs.Item.Length];
                for (int i = 0; i < rs.Item.Length; i++)
                {
                    // Column 0 of each row is taken as the user ID and column 1 as the name. A
                    // value that is not a string makes the cast throw, and the error lands in err.
                    userIDs[i] = (string)rs.Item[i].Value[0];
                    userNames[i] = (string)rs.Item[i].Value[1];
                }
            }
            catch (Exception ex)
            {
                err = ex.Message;
                return;
            }
        }
        #endregion
        public bool isProductEnabled(string code)
        {
            // There is no try/catch here, so gateway exceptions reach the caller.
            return oAgora.Fenteno.Product.IsValid(code);
        }

        /// <summary>
        /// Returns a form loaded with the profile, without showing it. When getProfile yields null,
        /// the lookup's err text is replaced by a translated message and null is returned.
        /// </summary>
        public frmUserProfileEdit editProfileForm(string profileName, ref string err)
        {
            csDtoUserProfileItem profile = getProfile(profileName, ref err);
            if (profile == null)
            {
                err = oCulture.TransMes("@BGT_ERR120", "", "", "", "");
                return null;
            }

            frmUserProfileEdit frmUserProfileEdit = new frmUserProfileEdit(oLibrary.IsMONO);
            frmUserProfileEdit.setUserProfilesObject(this);
            frmUserProfileEdit.setUserProfile(profile);
            return frmUserProfileEdit;
        }

        /// <summary>
        /// Returns an edit form with no profile set. Unlike Profile_Add, it does not mark the form
        /// as new.
        /// </summary>
        public frmUserProfileEdit addProfileForm(ref string err)
        {
            frmUserProfileEdit frmUserProfileEdit = new frmUserProfileEdit(oLibrary.IsMONO);
            frmUserProfileEdit.setUserProfilesObject(this);

            return frmUserProfileEdit;

        }
        public csDtoUserProfileItem[] getProfileList(ref string err)
        {
            // err is never set here, so exceptions from Utilities reach the caller.
            return oUtilities.getProfiles();
        }

        public csDtoUserProfileItem[] getProfileListResync(ref string err)
        {
            //tell utilities to redownload the profiles.
            //we do this so that if the application will always have a fresh copy of the config files.
            oUtilities.setProfilesChanged();
            return oUtilities.getProfiles();
        }
        /// <summary>
        /// Starts reloading the profile list on a background thread.
        /// </summary>
        /// <param name="err"></param>
        public void refreshProfileList(ref string err)
        {
            Cursor.Current = Cursors.WaitCursor;

            // Under Mono the message is plain English text; otherwise it is translated through the
            // culture object.
            if (oLibrary.IsMONO)
                setProgressMessage("Now Loading User Profiles");
            else
                setProgressMessage(oCulture.TransMes("@NOW_LOAD%", "@USER_PROFILES"));

            // The handler is attached before the thread starts, so a completion that arrives
            // quickly is not missed. The handler detaches itself, so each refresh adds one
            // subscription that its completion event then removes.
            oUtilities.profileListLoadComplete += new UtilitiesEventHandler(oUtilities_profileListLoadComplete);
            // The load runs on a new foreground thread. This method returns at once, and results
            // arrive through profileListChanged.
            Thread loadProfileListThread = new Thread(new ThreadStart(oUtilities.loadProfileListAsynch));
            loadProfileListThread.Start();
        }

        /// <summary>
        /// This traps the event that's fired by utilities.
        /// The event fires when the profile list loading thread returns.
        /// </summary>
        private void oUtilities_profileListLoadComplete()
        {
            //unsubscribe event
            oUtilities.profileListLoadComplete -= new UtilitiesEventHandler(oUtilities_profileListLoadComplete);

            // The removal above works with a fresh delegate because delegates with the same target
            // and method compare equal. The null check skips raising the event when no one is
            // subscribed.
            if(profileListChanged != null)
                profileListChanged(this);
        }

        public csDtoUserProfileItem getProfile(string code, ref string err)
        {
            try
            {
                // Exceptions from Utilities become err plus a null result, so callers test for
                // null.
                return oUtilities.getProfile(code, ref err);
            }
            catch (Exception ex)
            {
                err = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// Returns the tables of the given product, or null when the product is not found.
        /// </summary>
        /// <param name="fentenoCode"></param>
        /// <param name="err"></param>
        public csDtoTableItem[] getCompleteTableList(string fentenoCode, ref string err)
        {
            try
            {
                //1.  Check for product existance
                csDtoProductItem[] products = this.oAgora.Fenteno.Product.ListGet().Item;
                bool isValid = false;
                // Same case-insensitive existence check as getProductUserLists. The table list is
                // then requested with the code as the caller wrote it, not with the matched
                // product's spelling.
                for (int i = 0; i < products.Length; i++)
                {
                    if (products[i].Code.ToLower() == fentenoCode.ToLower())
                    {
                        isValid = true;
                        break;
                    }
                }
                if (!isValid)
                {
                    err = oCulture.TransMes("@NOT_FOUND%", "@PRODUCT", fentenoCode, "", "", "");
                    return null;
                }
                //2.  With the recordset get ListBox Items
                return this.oAgora.Fenteno.Table.ListGet(fentenoCode).Item;
            }
            catch (Exception ex)
            {
                err = ex.Message;
                return null;
            }

        }
        /// <summary>
        /// Shows the edit form for a new profile based on the Guest profile.
        /// </summary>
        /// <param name="err"></param>
        public void Profile_Add(ref string err)
        {
            frmUserProfileEdit frmUserProfileEdit = null;
            err = "";
            try
            {
                // A new profile starts from the Guest profile object with its Code blanked. If
                // Guest is not found, profile is null, the Code write throws, and err gets that
                // message.
                csDtoUserProfileItem profile = getProfile("Guest", ref err);
                profile.Code = "";

                frmUserProfileEdit = new frmUserProfileEdit(oLibrary.IsMONO);
                frmUserProfileEdit.setUserProfilesObject(this);
                frmUserProfileEdit.setIsNew(true);
                frmUserProfileEdit.setUserProfile(profile);

                //set the icon....
                frmUserProfileEdit.Icon = icon;


                // Form text is translated only outside Mono. The form goes through a Form variable
                // because TransWindowsForm takes it by ref, which needs a variable of exactly that
                // type.
                if (!oLibrary.IsMONO)
                {
                    Form form = frmUserProfileEdit;
                    oCulture.TransWindowsForm(ref form);
                }

                // On OK the edited profile is read back and saved through updateUserProfile, not
                // addUserProfile. Cancel leaves the store untouched.
                if (frmUserProfileEdit.ShowDialog() == DialogResult.OK)
                {
                    profile = frmUserProfileEdit.getUserProfile(ref err);
                    updateUserProfile(profile, ref err);
                }

            }
            catch (Exception ex)
            {
                // The error text is the message followed by "::" and the name of the method that
                // threw.
                err = ex.Message + "::" + ex.TargetSite.Name;
            }
            finally
            {
                // Once created, the form is disposed on every path, including errors.
                if (frmUserProfileEdit != null)
                    frmUserProfileEdit.Dispose();

            }
        }

        /// <summary>
        /// The counter and last time portion persist between calls, so IDs issued within the same
        /// hundredth of a second still differ.
        /// </summary>
        double _UniqueIDNumber_Counter = 0;

        string _UniqueIDNumber_LastTimePortion = "";
        /// <summary>
        /// Uses a logical formula in combination with a counter to guarentee unique IDs.
        /// </summary>
        public double UniqueIDNumber()
        {
            string _ResultantIDString = "";
            string _TimePortion = "";
            while (true) {
                // yyMMddHHmmssff gives 14 digits. Dropping the first two, the year, leaves 12:
                // month, day, hour, minute, second and hundredths.
                _ResultantIDString = String.Format("{0:yyMMddHHmmssff}", DateTime.Now);
                _TimePortion = _ResultantIDString.Substring(_ResultantIDString.Length - 12);
                // A new hundredth resets the counter to 0. Within the same hundredth the counter
                // climbs to at most 999. Past that it is pinned at 1000 and the loop spins until
                // the clock moves on, so at most 1000 IDs come from one hundredth.
                if (_UniqueIDNumber_LastTimePortion != _TimePortion) {
                    _UniqueIDNumber_Counter = 0;
                    break;
                } 
                _UniqueIDNumber_Counter = _UniqueIDNumber_Counter + 1;
                if (_UniqueIDNumber_Counter <= 999) {
                    break;
                }
                _UniqueIDNumber_Counter = 1000;
            }
            _UniqueIDNumber_LastTimePortion = _TimePortion;
            
            // Example: for the second call at 14 March 10:25:30.47, the time portion 031410253047
            // plus counter 001 parses to 31410253047001, with the leading zero dropped. The result
            // has at most 15 digits, so a double holds it exactly.
            return Double.Parse(_TimePortion + String.Format("{0:000}", _UniqueIDNumber_Counter));
        }


        #region Profile Manipulation Member Functions...

        /// <summary>
        /// Any non-empty err after oUtilities.updateProfile counts as failure, so err has to be
        /// empty on entry or cleared by that call. On failure, the message and stack trace go to
        /// the console and false is returned.
        /// </summary>
        private bool updateProfile(csDtoUserProfileItem profile, ref string err)
        {

            try
            {
                bool result = false;

                //1.  Update the active xml
                oUtilities.updateProfile(ref profile, ref err);
                if (err != "") { 
                  throw new Exception(err); 
                }
                //2.  Refresh the Profile list
                refreshProfileList(ref err);
                
                result = true;
                //3.  Return result
                return result;
            }
            catch (Exception ex)
            {
                //3.  Return error
                Console.WriteLine(ex.Message);
                Console.WriteLine(ex.StackTrace);
                err = ex.Message;
                return false;
            }
        }

        private bool addProfile(csDtoUserProfileItem profile, ref string err)
        {
            try
            {
                // The code is looked up first. A null result or a profile with an empty Code
                // counts as absent.
                csDtoUserProfileItem tmpProfile = getProfile(profile.Code, ref err);
                bool result = false;
                if (tmpProfile == null || tmpProfile.Code == "") //only add the profile if it doesn't exist already...
                {
                    //1.  Call the settings object to add the profile
                    oUtilities.addProfile(ref profile, ref err);
                    if (err != "")
                    {
                        throw new Exception(err);
                    }
                    //2.  Refresh the Profile list
                    refreshProfileList(ref err);
                    result = true;
                }
                else
                {
                    // A duplicate code leaves the store unchanged and returns false with a
                    // translated already-exists message.
                    err = oCulture.TransMes("@ALREADY_EXISTS", "@PROFILE", profile.Code, "", "", "");
                    result = false;

                }

                //3.  Return result
                return result;
            }
            catch (Exception ex)
            {
                //3.  Return error
                err = ex.Message;
                return false;
            }

        }

        private bool removeProfile(string code, ref string err)
        {
            try
            {
                err = "";
                bool result = false;

                // An unknown code returns false before anything is deleted, and err holds whatever
                // the lookup set.
                if (oUtilities.getProfile(code, ref err) == null)
                    return false;

                //1.  Call the settings object to delete the user

                oUtilities.deleteProfile(code, ref err);


                // The store is marked changed and the list reloaded only when deleteProfile left
                // err empty. Otherwise false is returned with the Utilities error text.
                if (err == "")
                {
                    //apply the changes to the profile file.
                    oUtilities.setProfilesChanged();
                    
                    //2.  Refresh the Profile list
                    refreshProfileList(ref err);
                    result = true;
                }
                //3.  Return result
                return result;
            }
            catch (Exception ex)
            {
                //3.  Return error
                err = ex.Message;
                return false;
            }

        }



        #endregion

        public void setProgressMessage(string xMess)
        {
            // Nothing in the program listens to the progress text; it is raised for any listener.
            setProgressMessageFire?.Invoke(this, xMess);
        }
        

    }
}
