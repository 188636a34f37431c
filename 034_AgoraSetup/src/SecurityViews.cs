/*
 * Wraps the engine's security view API for the setup tool. Add, edit and delete first check the
 * current list from Utilities, matching codes without regard to case. They turn every failure into
 * a message in the err parameter instead of throwing, and rebuild a local cache. Only
 * getSecurityViewList reads the cache; lookups and existence checks fetch the list from Utilities
 * each time. Each successful rebuild raises securityViewListChanged. User and profile lists load
 * synchronously or on a background thread, where a one-shot subscription forwards the Utilities
 * completion event to this object's own event.
 */
using System;
using System.Collections;
using System.Drawing;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// a security view object
    /// </summary>
    public class SecurityViews
    {
        private csAgora oAgora;
        private Utilities oUtilities;
        public csCulture oCulture;
        /// <summary>
        /// Snapshot of the views, cleared and refilled on each refresh; it is built at construction
        /// and after each add, edit or delete.
        /// </summary>
        private ArrayList securityList;
        public Icon icon;

        /// <summary>
        /// Raised with this object as the argument after each successful cache rebuild.
        /// </summary>
        public event SecurityViewEventHandler securityViewListChanged;
        public event SecurityViewEventHandler userListLoadComplete;
        public event SecurityViewEventHandler userprofileListLoadComplete;
        
        private csDtoUserItem[] userList = new csDtoUserItem[0];

        /// <summary>
        /// Fills the cache right away so getSecurityViewList works at once; no handler can be
        /// attached yet, so this first change event reaches no one. err is set only if the refresh
        /// throws.
        /// </summary>
        internal SecurityViews(csAgora oAgora, Utilities oUtilities, ref string err)
        {
            this.oAgora = oAgora;
            this.oCulture = oAgora.Culture;
            this.oUtilities = oUtilities;

            this.securityList = new ArrayList();
            this.refreshSecurityList(ref err);
        }

        // set the icon to be used when launching any dialog box
        public void setIcon(Icon ico)
        {
            this.icon = ico;
        }

        // add a security view item to the system
        public void addSecurityItem(ref csDtoSecurityViewItem itm, ref string err)
        {
            try
            {

                // make sure the item doesn't already exist
                csDtoSecurityViewItem[] currentItems = this.oUtilities.getSecurityList().Item;

                bool found = false;
                // The loop does not stop at the first match. Matching ignores case, so NunitView
                // and nunitview count as the same code.
                for (int i = 0; i < currentItems.Length; i++)
                {

                    if (currentItems[i].Code.ToLower() == itm.Code.ToLower())
                    {
                        found = true;
                    }

                }

                // if found throw an exception
                if (found)
                {
                    // TransMes builds a localized message; it is thrown and caught below, so the
                    // caller sees it only through err.
                    throw new Exception(this.oCulture.TransMes("@EXISTS_NAM_AL%", "@SEC_VIEW",
                        itm.Code, "", "", ""));
                }

                // Create reports failure through err rather than by throwing; rethrowing sends
                // both kinds of failure down the same catch path.
                this.oAgora.SecurityView.Create(ref itm, ref err);

                if (err != "")
                {
                    throw new Exception(err);
                }

                // Replaces the caller's reference with the stored copy, so engine-filled fields
                // such as BitPosition reach the caller; the edit tests read the position this way.
                itm = this.oAgora.SecurityView.Find(itm.Code);

                // update our cache
                this.refreshSecurityList(ref err);
            }
            catch (Exception e)
            {
                // Single exit for every failure: the message goes into err, and the cache is not
                // refreshed on this path.
                err = e.Message;
            }
        }

        // update an item that already exists in the system, identified by its bit position
        public void editSecurityItem(csDtoSecurityViewItem itm, ref string err)
        {
            // The target is found by BitPosition. The code may differ from the stored one, which
            // makes the edit a rename.
            try
            {
                
                // make sure the item already exists
                string oldCode = "";
                csDtoSecurityViewItem[] currentItems = this.oUtilities.getSecurityList().Item;

                bool found = false;
                for (int i = 0; i < currentItems.Length; i++)
                {

                    // If several entries share the position, the last one's code becomes oldCode,
                    // since the loop does not stop early.
                    if (currentItems[i].BitPosition == itm.BitPosition)
                    {
                        found = true;
                        oldCode = currentItems[i].Code;
                    }

                }

                // if not found throw an exception
                if (!found)
                {
                    throw new Exception(this.oCulture.TransMes("@DOES_NOT_EXIST", "@SEC_VIEW",
                        "", "", "", ""));
                }

                // if the new code is different from the old code, 
                // make sure the new does not exist
                if (oldCode != itm.Code)
                {
                    // Runs only for a rename. When the code is unchanged, this check is skipped,
                    // so the item's own entry does not count as a clash.
                    found = false;
                    for (int i = 0; i < currentItems.Length; i++)
                    {
                        if (currentItems[i].Code.ToLower() == itm.Code.ToLower())
                        {
                            found = true;
                        }
                    }

                    if (found)
                    {
                        throw new Exception(this.oCulture.TransMes("@EXISTS_NAM_AL%", "@SEC_VIEW",
                            itm.Code, "", "", ""));
                    }
                }

                // Update reports failure through err, which is rethrown below so that it, too,
                // ends in the catch.
                this.oAgora.SecurityView.Update(ref itm, ref err);

                if (err != "")
                {
                    throw new Exception(err);
                }

                // update our cache
                this.refreshSecurityList(ref err);
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        // delete an item that already exists in the system
        public void deleteSecurityItem(string code, ref string err)
        {
            // Existence is checked first, so an unknown code yields DOES_NOT_EXIST and Delete is
            // never called.
            try
            {

                // make sure the item already exists
                csDtoSecurityViewItem[] currentItems = this.oUtilities.getSecurityList().Item;

                bool found = false;
                for (int i = 0; i < currentItems.Length; i++)
                {

                    if (currentItems[i].Code.ToLower() == code.ToLower())
                    {
                        found = true;
                    }

                }

                // if not found throw an exception
                if (!found)
                {
                    throw new Exception(this.oCulture.TransMes("@DOES_NOT_EXIST", "@SEC_VIEW",
                        "", "", "", ""));
                }

                // Delete takes no err, so only an exception from it reaches the catch.
                this.oAgora.SecurityView.Delete(code);
            }
            catch (Exception e)
            {
                // The refresh after this catch runs on success and failure alike. It writes err
                // only if it throws itself, so a delete error normally survives to the caller.
                err = e.Message;
            }

            // update our cache
            this.refreshSecurityList(ref err);
        }

        // get a list of all security items
        public csDtoSecurityViewItem[] getSecurityViewList(ref string err)
        {
            try
            {
                // ToArray(Type) builds a new typed array from the cache, so it reflects the state
                // at the last refresh, not the engine's live list.
                return (csDtoSecurityViewItem[])securityList.ToArray(typeof(csDtoSecurityViewItem));
            }
            catch (Exception e)
            {
                err = e.Message;

                return null;
            }
        }

        // find a specifig security view
        public csDtoSecurityViewItem getSecurityView(string code, ref string err)
        {
            try
            {
                csDtoSecurityViewItem[] currentItems = this.oUtilities.getSecurityList().Item;

                // Returns the first match (ignoring case) directly from the Utilities list.
                for (int i = 0; i < currentItems.Length; i++)
                {

                    if (currentItems[i].Code.ToLower() == code.ToLower())
                    {
                        return currentItems[i];
                    }

                }

                // Reached only when no code matched; caught below, which turns it into err plus a
                // null result.
                throw new Exception(this.oCulture.TransMes("@DOES_NOT_EXIST", "@SEC_VIEW",
                    "", "", "", ""));
            }
            catch (Exception e)
            {
                err = e.Message;

                return null;
            }
        }

        // get a list of all users
        public csDtoUserItem[] getUserList(ref string err)
        {
            // Ignores err; any failure inside Utilities would surface as an exception.
            return this.oUtilities.getUsers();
        }

        public csDtoUserItem[] SynchronousLoadUserList()
        {
            return this.oUtilities.loadUsersSynch();
        }

        public void AsynchronousLoadUserList()
        {
            // Subscribes before the thread starts, so the completion event cannot fire before a
            // handler is attached.
            this.oUtilities.userListLoadComplete += new UtilitiesEventHandler(oUtilities_userListLoadComplete);

            // The load runs on a new thread, so this method returns before the user list is ready.
            System.Threading.Thread bgThread = new System.Threading.Thread(this.oUtilities.loadUsersAsynch);
            bgThread.Start();
        }

        void oUtilities_userListLoadComplete()
        {
            // Removing a new delegate works because delegates compare equal by target and method;
            // the handler therefore fires once per load.
            this.oUtilities.userListLoadComplete -= new UtilitiesEventHandler(oUtilities_userListLoadComplete);

            if (this.userListLoadComplete != null)
            {
                // Forwards completion to this object's subscribers, if any, passing this object.
                this.userListLoadComplete(this);
            }
        }

        public void AsynchronousLoadUserProfileList()
        {
            this.oUtilities.profileListLoadComplete += new UtilitiesEventHandler(oUtilities_userprofileListLoadComplete);

            // Same one-shot pattern as the user list load, for profiles.
            System.Threading.Thread bgThread = new System.Threading.Thread(this.oUtilities.loadProfileListAsynch);
            bgThread.Start();
        }

        void oUtilities_userprofileListLoadComplete()
        {
            this.oUtilities.profileListLoadComplete -= new UtilitiesEventHandler(oUtilities_userprofileListLoadComplete);

            if (this.userprofileListLoadComplete != null)
            {
                this.userprofileListLoadComplete(this);
            }
        }

        public csDtoUserProfileItem[] getUserProfileList(ref string err)
        {
            // Loads the profile list synchronously; err is not used.
            return this.oUtilities.loadProfileListSynch();
        }

        private void refreshSecurityList(ref string err)
        {
            try
            {
                // Clearing first drops views that were removed. If getSecurityList then throws,
                // the cache stays empty and no change event is raised.
                this.securityList.Clear();

                csDtoSecurityViewList currentItems = this.oUtilities.getSecurityList();
                // A null Item array leaves the cache empty, but the change event below is still
                // raised.
                if (currentItems.Item != null)
                {
                    for (int i = 0; i < currentItems.Item.Length; i++)
                    {
                        this.securityList.Add(currentItems.Item[i]);
                    }
                }

                // let the form know
                if (this.securityViewListChanged != null)
                {
                    this.securityViewListChanged(this);
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
    }
}
