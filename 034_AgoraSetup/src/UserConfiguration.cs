/*
 * Wraps the engine's user administration for the setup program: it gates user, profile and mapping
 * reads and writes behind an admin flag, loads Windows domains and their users and groups through
 * System.DirectoryServices, and hands out the edit form for a user. Almost every method reports
 * failure through a ref string that is empty on success, and most first return an access-denied
 * message when isAdmin is false. User-list refreshes, and domain loads started through
 * loadDomainListAsync, run on background threads and report completion through the userListChanged
 * and domainListLoadComplete events; domain item searches raise domainItemLoadComplete. Domain
 * results are cached in two arrays that the getter methods return until the next load replaces
 * them.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.DirectoryServices;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// Code for system configuration
    /// </summary>
    public class UserConfiguration
    {
        /// <summary>
        /// Engine gateway used for culture, product checks, SQL queries and clearing logons.
        /// </summary>
        Agora.Gateway.csAgora oAgora;
        /// <summary>
        /// Helper that holds and loads the admin user and profile data this class reads and writes.
        /// </summary>
        Utilities oUtilities;
        csLibrary oLibrary;
        /// <summary>
        /// When false, every admin operation returns access denied, and the admin user lists come
        /// back with each Password set to null.
        /// </summary>
        public bool isAdmin;
        public csCulture oCulture;
        public System.Drawing.Icon icon;
        /// <summary>
        /// Last domain names found by loadDomainList; null until a load succeeds, and read by
        /// getDomainList.
        /// </summary>
        private string[] domainArray=null;
        /// <summary>
        /// Last user and group names from loadDomainItemList or searchDomain, returned by
        /// getDomainItemList.
        /// </summary>
        private string[] domainItemArray = null;

        //events to catch change of statud text and status type (i.e error / information
        internal event UserConfigurationProgressMessageEventHandler setProgressMessageFire = null;
        public void setProgressMessage(string xMess)
        {
            // Nothing in the program listens to the progress text; it is raised for any listener.
            setProgressMessageFire?.Invoke(this, xMess);
        }

        /// <summary>
        /// Raised after a background admin user refresh finishes, and also at once when
        /// refreshUserListAdmin is denied.
        /// </summary>
        public event UserConfigurationEventHandler userListChanged = null;
        /// <summary>
        /// Raised by loadDomainList; when that runs through loadDomainListAsync, handlers run on
        /// the worker thread.
        /// </summary>
        public event UserConfigurationEventHandler domainListLoadComplete = null;
        /// <summary>
        /// Raised when loadDomainItemList or searchDomain has stored a new result in
        /// domainItemArray.
        /// </summary>
        public event UserConfigurationEventHandler domainItemLoadComplete = null;

        /// <summary>
        /// Stores the collaborators; any exception, such as oAgora being null when its Culture is
        /// read, is caught and returned in err as the failing method and message, leaving the later
        /// fields unset.
        /// </summary>
        internal UserConfiguration(csAgora oAgora, Utilities oUtilities, csLibrary oLibrary, bool isAdmin, ref string err)
        {
            err = "";
            try
            {
                this.oAgora = oAgora;
                this.oCulture = oAgora.Culture;
                this.oUtilities = oUtilities;
                this.isAdmin = isAdmin;
                this.oLibrary = oLibrary;
            }
            catch (Exception e)
            {
                err = e.TargetSite + ":" + e.Message;
            }
        }



        /// <summary>
        /// Returns true only for an admin session whose typed password equals the stored password
        /// of the admin user named "system"; a lookup error or a missing user gives false. When the
        /// stored Password object is null, only a null argument matches, so an empty string does
        /// not.
        /// </summary>
        public bool checkSystemPassword(string password)
        {
            string err="";
            if (!isAdmin)
            {
                return false;
            }

            Agora.Engine.csDtoUserAdminItem item = this.oUtilities.getAdminUser("system", ref err);
            if (err != "")
            {
                return false;
            }
            if (item != null)
            {
                if (item.Password != null)
                {
                    return item.Password.Password == password;
                }
                else
                {
                    return password == null;
                }

            }
            return false;
        }

        /// <summary>
        /// Fills userIDs and userNames in parallel from the VISION.SYSUSERS rows of one product:
        /// row i gives userIDs[i] from column 0 and userNames[i] from column 1. Both arrays are
        /// left as passed when access is denied, the product is invalid, or the query returns
        /// feedback.
        /// </summary>
        public void getProductUserLists(string product, ref string[] userIDs, ref string[] userNames, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return;
            }

            err = "";
            try
            {
                if (!oAgora.Fenteno.Product.IsValid(product))
                {
                    err = oCulture.TransMes("@NOT_FOUND%", "@PRODUCT", product, "", "");
                    return;
                }
                // Single quotes in the product are doubled so the value stays inside the SQL
                // string literal; for example O'Neil becomes O''Neil. A null product becomes an
                // empty literal.
                string commandText = "SELECT * FROM [VISION.SYSUSERS] WHERE [/SYSUSERS/Product]='" + (product ?? "").Replace("'", "''") + "'";
                csDtoRecordSet recordset = new csDtoRecordSet();


                Agora.Engine.csDtoQueryFeedBackList feedBackList = null;
                feedBackList = oAgora.Fenteno.Query.ExecuteSQL(commandText, ref recordset);
                // Any feedback item counts as failure, and only the first item's message is passed
                // through the catch into err.
                if ((feedBackList != null) && (feedBackList.Item != null))
                {
                    throw (new Exception(feedBackList.Item[0].UserMessage));
                }


                userIDs = new string[recordset.Item.Length];
                userNames = new string[recordset.Item.Length];

                for (int i = 0; i < recordset.Item.Length; i++)
                {
                    userIDs[i] = (string)recordset.Item[i].Value[0];
                    userNames[i] = (string)recordset.Item[i].Value[1];
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }

        }

        /// <summary>
        /// Loads the user by code through getUserAdmin and returns a form already filled with that
        /// user's details; on access denied, a lookup error or an unknown user it returns null with
        /// err set.
        /// </summary>
        public frmUserConfigurationEditUserEvo1 editUserForm(string userName, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return null;
            }



            try
            {

                Agora.Engine.csDtoUserAdminItem item = getUserAdmin(userName, ref err);
                if (err != "")
                {
                    throw (new Exception(err));
                }
                if (item == null)
                {
                    throw (new Exception(oCulture.TransMes("@NOT_FOUND%", "@USER_NAME", userName, "", "")));
                }

                frmUserConfigurationEditUserEvo1 add = new frmUserConfigurationEditUserEvo1(this, oLibrary.IsMONO);
                add.setUserDetails(item);
                return add;
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }


        }

        /// <summary>
        /// Returns an empty edit form without touching err, so err keeps whatever value the caller
        /// passed when access is granted.
        /// </summary>
        public frmUserConfigurationEditUserEvo1 addUserForm(ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return null;
            }


            return new frmUserConfigurationEditUserEvo1(this, oLibrary.IsMONO);
        }



        /// <summary>
        /// Admin-only pass-through to the utilities mapping lookup for one user and profile.
        /// </summary>
        public csDtoUserAdminProductMapping getUserMappingList(string userCode, string profileCode, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return null;
            }
            return oUtilities.getUserMapping(userCode, profileCode, ref err);
        }



        /// <summary>
        /// Admin-only pass-through to the utilities mapping lookup for a profile alone.
        /// </summary>
        public csDtoUserAdminProductMapping getUserMappingListProfile(string profileCode, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return null;
            }
            return oUtilities.getUserMappingProfile(profileCode, ref err);
        }



        /// <summary>
        /// Starts reloading the admin user list on a background thread.
        /// </summary>
        /// <param name="err">Referenced error parameter</param>
        public void refreshUserListAdmin(ref string err)
        {
            // A denied call still runs the completion handler so userListChanged listeners learn
            // the refresh ended; its unsubscribe is then harmless because removing a handler that
            // was never added does nothing.
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                oUtilities_userListLoadComplete();
                return;
            }

            // The wait cursor is set here and is not reset anywhere in this class.
            Cursor.Current = Cursors.WaitCursor;

            // Under Mono the message is plain text; otherwise it is built from culture message
            // keys.
            if (oLibrary.IsMONO)
            {
                setProgressMessage("Now Loading User Details");
            }
            else
            {
                setProgressMessage((oCulture.TransMesPlus("@NOW_LOAD% +@USER_DETAILS")));
            }




            // Subscribes before starting the thread so a fast load cannot finish before the
            // handler is attached. err is not written on this path, so any earlier value in it
            // survives.
            oUtilities.userAdminListLoadComplete += new UtilitiesEventHandler(oUtilities_userListLoadComplete);
            // The load runs on a new thread, so this method returns before the user list has been
            // reloaded.
            System.Threading.Thread thread = new System.Threading.Thread(new System.Threading.ThreadStart(oUtilities.loadAdminUsersAsynch));
            thread.Start();
        }


        /// <summary>
        /// Unsubscribes itself before raising userListChanged so each refresh call yields one
        /// notification; removing through a new delegate works because delegates compare by target
        /// and method.
        /// </summary>
        private void oUtilities_userListLoadComplete()
        {
            oUtilities.userAdminListLoadComplete -= new UtilitiesEventHandler(this.oUtilities_userListLoadComplete);
            if (userListChanged != null) userListChanged(this);
        }


        /// <summary>
        /// Gets the user list data structure
        /// </summary>
        /// <param name="err">Referenced error</param>
        /// <returns></returns>
        public csDtoUserAdminItem[] getUserListAdmin(ref string err)
        {
            // Reads the admin users without an admin check; for non-admin sessions each returned
            // item has its Password set to null before it is handed back.
            err = "";
            Agora.Engine.csDtoUserAdminItem[] userList = oUtilities.getAdminUsers(ref err);
            if (err != "")
            {
                return null;
            }

            if (isAdmin == false)
            {
                //clear passwords
                for (int i = 0; i < userList.Length; i++)
                {
                    userList[i].Password = null;
                }
            }

            return userList;
        }

        /// <summary>
        /// Same as getUserListAdmin, but first marks the user data as changed in the utilities
        /// before reading.
        /// </summary>
        public csDtoUserAdminItem[] getUserListAdminResync(ref string err)
        {
            err = "";
            oUtilities.setUsersChanged();

            Agora.Engine.csDtoUserAdminItem[] userList = oUtilities.getAdminUsers(ref err);
            if (err != "")
            {
                return null;
            }

            if (isAdmin == false)
            {
                //clear passwords
                for (int i = 0; i < userList.Length; i++)
                {
                    userList[i].Password = null;
                }

            }

            return userList;
        }

        /// <summary>
        /// Returns the plain user list with no admin check; err is only reset here.
        /// </summary>
        public csDtoUserItem[] getUserList(ref string err)
        {
            err = "";
            Agora.Engine.csDtoUserItem[] userList = oUtilities.getUsers();
            if (err != "")
            {
                return null;
            }

            return userList;
        }


        /// <summary>
        /// Get userAdmin details
        /// </summary>
        /// <param name="code"></param>
        public csDtoUserAdminItem getUserAdmin(string code, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return null;
            }


            err = "";
            try
            {
                Agora.Engine.csDtoUserAdminItem[] oUserAdmin = oUtilities.getAdminUsers(ref err);
                if (err != "")
                {
                    throw (new Exception(err));
                }

                // Scans the whole admin list and returns the first item whose Code matches
                // exactly, with case, so "Guest" does not match "guest"; no match gives a
                // not-found error and null.
                for (int i = 0; i < oUserAdmin.Length; i++)
                {
                    if (oUserAdmin[i].Code == code)
                    {
                        return oUserAdmin[i];
                    }
                }

                throw (new Exception(oCulture.TransMes("@NOT_FOUND%", "@USER_NAME", code, "", "", "")));

            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }

        }



        /// <summary>
        /// Forwards to the same utilities flag that getUserListAdminResync sets.
        /// </summary>
        public void setUsersChanged()
        {
            oUtilities.setUsersChanged();
        }



        /// <summary>
        /// Get Profile List
        /// </summary>
        /// <returns></returns>
        public Agora.Engine.csDtoUserProfileItem[] getUserProfileList()
        {
            // Non-admin sessions get null with no error text, unlike the other admin methods.
            if (isAdmin == false) return null;
            return oUtilities.loadProfileListSynch();

        }

        /// <summary>
        /// Get profile details
        /// </summary>
        /// <param name="code"></param>
        public Agora.Engine.csDtoUserProfileItem getUserProfileItem(string code, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return null;
            }

            return oUtilities.getProfile(code, ref err);
        }

        /// <summary>
        /// Get admin profile details
        /// </summary>
        /// <param name="code"></param>
        public Agora.Engine.csDtoUserAdminProfile getUserAdminProfileItem(string code, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return null;
            }

            // Builds an admin profile that carries only the Code and Description of the looked-up
            // profile.
            Agora.Engine.csDtoUserAdminProfile adminProfile = new csDtoUserAdminProfile();
            Agora.Engine.csDtoUserProfileItem item = oUtilities.getProfile(code,ref err);
            if (err != "")
            {
                return null;
            }
            adminProfile.Code = item.Code;
            adminProfile.Description = item.Description;
            return adminProfile;
        }


        /// <summary>
        /// Runs loadDomainList on a new thread and discards its error; results arrive through
        /// domainListLoadComplete and getDomainList.
        /// </summary>
        public void loadDomainListAsync()
        {
            System.Threading.Thread thread = new System.Threading.Thread(new System.Threading.ThreadStart(loadDomainList));
            thread.Start();
        }
        private void loadDomainList()
        {
            string err = "";
            loadDomainList(ref err);
        }
        /// <summary>
        /// Enumerates the children of the WinNT: provider root, the visible network domains, and
        /// stores their names in domainArray. On failure it shows a message box, sets err and
        /// returns null while domainArray keeps its previous value.
        /// </summary>
        public string[] loadDomainList(ref string err)
        {
            err = "";
            DirectoryEntry root = null;
            try
            {
                ArrayList arrayList = new ArrayList();
                root = new DirectoryEntry("WinNT:");
                foreach (DirectoryEntry domain in root.Children)
                {
                    arrayList.Add(domain.Name);
                }
                this.domainArray = (string[])arrayList.ToArray(typeof(string));
                if (domainListLoadComplete != null) domainListLoadComplete(this);
                return (string[])arrayList.ToArray(typeof(string));
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
                err = e.Message;
                return null;
            }
            finally
            {
                // The finally block raises domainListLoadComplete whether the enumeration
                // succeeded or failed, in addition to the raise in the try on success, and closes
                // the root entry.
                if (domainListLoadComplete != null) domainListLoadComplete(this);
                if (root != null) root.Close();
            }
        }

        /// <summary>
        /// Returns the cached array from the last successful loadDomainList, or null before one;
        /// err is not used.
        /// </summary>
        public string[] getDomainList(ref string err)
        {
            return this.domainArray;
        }
        public string[] getDomainItemList(ref string err)
        {
            return this.domainItemArray;
        }



        /// <summary>
        /// Searches the domain over LDAP and collects user logon names when users is true and group
        /// names when groups is true, users first; with both false the result is an empty array.
        /// The combined list replaces domainItemArray and raises domainItemLoadComplete; on an
        /// error it returns null and leaves the cache as it was.
        /// </summary>
        public string[] loadDomainItemList(string domain, bool users, bool groups, ref string err)
        {
            err = "";
            DirectoryEntry domainEntry = null;
            try
            {
                ArrayList arrayList = new ArrayList();
                domainEntry = new DirectoryEntry("LDAP://" + domain);
                DirectorySearcher domainSearcher = new DirectorySearcher(domainEntry);
                // Gives up waiting for the directory after 30 seconds.
                domainSearcher.ClientTimeout = new TimeSpan(0, 0, 0, 30);
                if (users == true)
                {
                    domainSearcher.Filter = "(&(objectCategory=Person)(objectClass=user))";
                    SearchResultCollection userCollection = domainSearcher.FindAll();
                    foreach (SearchResult user in userCollection)
                    {
                        int propPoint = 0;
                        int valPoint = 0;

                        // Finds the position of samaccountname among the property names; for
                        // example names cn, mail, samaccountname give propPoint 2.
                        foreach (string prop in user.Properties.PropertyNames)
                        {
                            if (prop == "samaccountname")
                            {
                                break;
                            }
                            propPoint++;
                        }

                        // Takes the value collection at the same position, relying on
                        // PropertyNames and Values enumerating in the same order; when the name is
                        // absent propPoint equals the count, no position matches, and the user
                        // adds nothing.
                        if (propPoint <= user.Properties.PropertyNames.Count)
                        {
                            foreach (System.DirectoryServices.ResultPropertyValueCollection values in user.Properties.Values)
                            {
                                if (valPoint == propPoint)
                                {
                                    // Only the first value of the account name is used.
                                    arrayList.Add(Convert.ToString(values[0]));
                                    break;
                                }
                                valPoint++;
                            }
                        }
                    }
                }
                if (groups == true)
                {
                    domainSearcher.Filter = "(objectClass=group)";
                    SearchResultCollection groupCollection = domainSearcher.FindAll();
                    foreach (SearchResult group in groupCollection)
                    {
                        // Substring(3) drops the three-character prefix of the entry name, so
                        // "CN=Sales" becomes "Sales".
                        if (group.GetDirectoryEntry().Name != null)
                        {
                            arrayList.Add(group.GetDirectoryEntry().Name.Substring(3));
                        }
                    }
                }
                this.domainItemArray = (string[])arrayList.ToArray(typeof(string));
                if (domainItemLoadComplete != null) domainItemLoadComplete(this);
                return (string[])arrayList.ToArray(typeof(string));
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
            finally
            {
                if (domainEntry != null) domainEntry.Close();
            }
        }

        /// <summary>
        /// Looks for users and groups in the domain whose name equals item and stores the matches
        /// in domainItemArray, raising domainItemLoadComplete. The result can hold both a user and
        /// a group of the same name.
        /// </summary>
        public string[] searchDomain(string domain, string item, ref string err)
        {
            err = "";
            DirectoryEntry domainEntry = null;
            try
            {
                ArrayList arrayList = new ArrayList();
                domainEntry = new DirectoryEntry("LDAP://" + domain);
                DirectorySearcher domainSearcher = new DirectorySearcher(domainEntry);
                domainSearcher.Filter = "(&(objectCategory=Person)(objectClass=user))";
                SearchResultCollection userCollection = domainSearcher.FindAll();
                foreach (SearchResult user in userCollection)
                {
                    // Logon names are compared case-insensitively, so item "Admin" matches
                    // "admin"; the account name is added with its stored case.
                    if ((user.Properties["SAMAccountName"][0] != null) && (user.Properties["SAMAccountName"][0].ToString().ToLower() == item.ToLower()))
                    {
                        arrayList.Add(user.Properties["SAMAccountName"][0].ToString());
                    }
                }
                domainSearcher.Filter = "(objectClass=group)";
                userCollection = domainSearcher.FindAll();
                foreach (SearchResult user in userCollection)
                {
                    // Group names, after the first three characters are dropped, must match item
                    // exactly including case.
                    if ((user.GetDirectoryEntry().Name != null) && (user.GetDirectoryEntry().Name.Substring(3) == item))
                    {
                        arrayList.Add(user.GetDirectoryEntry().Name.Substring(3));
                    }
                }
                this.domainItemArray = (string[])arrayList.ToArray(typeof(string));
                if (domainItemLoadComplete != null) domainItemLoadComplete(this);
                return (string[])arrayList.ToArray(typeof(string));
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
            finally
            {
                if (domainEntry != null) domainEntry.Close();
            }
        }

        public void setIcon(Icon i)
        {
            this.icon = i;
        }

        /// <summary>
        /// Method to set user details
        /// </summary>
        /// <param name="user">User details</param>
        /// <param name="err">referenced error parameter</param>
        public void setUserDetails(Agora.Engine.csDtoUserAdminItem user, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return;
            }

            // No existence check is made here, unlike addUser; the update and refresh in
            // updateUserDetails decide the outcome and any error is passed back in err.
            try
            {
                updateUserDetails(user, ref err);
                if (err != "")
                {
                    throw (new Exception(err));
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        public void addUser(Agora.Engine.csDtoUserAdminItem user, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return;
            }

            err = "";
            try
            {
                // getUserAdmin reports a missing user as an error, so err is cleared here because
                // not-found is the expected case for a new code. An item with an empty Code also
                // counts as absent.
                Agora.Engine.csDtoUserAdminItem itemExists = getUserAdmin(user.Code, ref err);
                err = "";
                if ((itemExists == null) || (itemExists.Code == ""))
                {
                    addNewUser(user, ref err);
                    if (err != "")
                    {
                        throw (new Exception(err));
                    }
                }
                else
                {
                    // An existing code leaves the stored user untouched and returns the
                    // already-exists message.
                    throw (new Exception(oCulture.TransMes("@ALREADY_EXISTS", "@USER_NAME", user.Code, "", "")));
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Method to remove current User 
        /// </summary>
        /// <param name="err">referenced error parameter</param>
        public void removeUser(string code, ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return;
            }

            try
            {
                // The existence check turns a missing code into a not-found error before
                // deleteAdminUser is called.
                Agora.Engine.csDtoUserAdminItem item = getUserAdmin(code, ref err);
                if (err != "")
                {
                    throw (new Exception(err));
                }
                if ((item == null) || (item.Code == ""))
                {
                    throw (new Exception(oCulture.TransMes("@NOT_FOUND%", "@USER_NAME", code, "", "")));
                }
                oUtilities.deleteAdminUser(code, ref err);
                if (err != "")
                {
                    throw (new Exception(err));
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Method to clear the current user
        /// </summary>
        /// <param name="err">referenced error parameter</param>
        public void clearUser(string code, ref string err)
        {
            // err is only written on failure, so a caller must pass it in empty to read success
            // from it.
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return;
            }

            try
            {
                oAgora.Users.ClearLogon(code);
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        public void clearAllUser(ref string err)
        {
            if (isAdmin == false)
            {
                err = oCulture.TransMes("@ACCESS_DENIED");
                return;
            }

            try
            {
                // Clears every logon through the engine, with the same err convention as
                // clearUser.
                oAgora.Users.ClearLogonAll();
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Internal method to update the details of the current user
        /// </summary>
        /// <param name="err">referenced error parameter</param>
        private void updateUserDetails(Agora.Engine.csDtoUserAdminItem user, ref string err)
        {
            err = "";
            try
            {
                // Writes the user, then starts a background list refresh; the refresh writes err
                // only when access is denied, so an update error survives it.
                oUtilities.updateAdminUser(ref user, ref err);
                refreshUserListAdmin(ref err);
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Method to add a new user
        /// </summary>
        /// <param name="err">referenced error parameter</param>
        private void addNewUser(Agora.Engine.csDtoUserAdminItem user, ref string err)
        {

            err = "";
            try
            {
                // Adds the user, then starts the same background refresh used after an update, so
                // userListChanged follows once the list reloads.
                oUtilities.addAdminUser(ref user, ref err);
                refreshUserListAdmin(ref err);
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
    }
}
