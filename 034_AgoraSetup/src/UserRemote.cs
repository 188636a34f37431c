/*
 * Wraps remote security users and groups for the setup screens with one pattern for both. A
 * private find method turns a lookup exception into err. The public create, modify and remove
 * methods check whether the record exists first, then call the matching Utilities method. Each
 * success marks the Utilities list dirty and raises the matching list-changed event. Results and
 * failures travel through the ref err string instead of exceptions, and "" means success.
 */
using System;
using System.Drawing;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// the remote security users and groups object
    /// </summary>
    public class UserRemote
    {
        /// <summary>
        /// Used for the existence checks, which go to the client directly rather than through
        /// Utilities.
        /// </summary>
        private csAgora oAgora;
        /// <summary>
        /// Supplies the list, add, update and delete calls, and receives the dirty marks after each
        /// change.
        /// </summary>
        private Utilities oUtilities;
        public csCulture oCulture;
        public Icon icon;

        /// <summary>
        /// Raised with this object as sender after a successful create, modify or remove of a
        /// remote user.
        /// </summary>
        public event RemoteUserEventHandler userListChanged;
        public event RemoteUserEventHandler userGroupListChanged;

        internal UserRemote(csAgora oAgora, Utilities oUtilities, ref string err)
        {
            this.oAgora = oAgora;
            this.oCulture = oAgora.Culture;
            this.oUtilities = oUtilities;
        }

        // set the icon to be used when launching any dialog box
        public void setIcon(Icon ico)
        {
            this.icon = ico;
        }

        #region Remote Users

        public csDtoUserRemoteSecItem[] getRemoteUserList(ref string err)
        {
            // Goes through Utilities, whose list remoteUsersChanged marks dirty after every
            // change.
            return this.oUtilities.getRemoteUsers(ref err);
        }

        public csDtoUserRemoteSecItem getRemoteUser(string code, ref string err)
        {
            csDtoUserRemoteSecItem user = findRemoteUser(code, ref err);
            // Separates a missing user from a failed lookup: if Find threw, err already holds that
            // message and is kept, and only a clean null gets the does-not-exist text.
            if (user == null && err == "") err = "The remote user " + code + " does not exist";
            return user;
        }

        // the user, or null without an error when there is none
        private csDtoUserRemoteSecItem findRemoteUser(string code, ref string err)
        {
            // Cleared first, so a null return with err == "" means "no such user" rather than
            // carrying an older error.
            err = "";
            try
            {
                return this.oAgora.RemoteSecurity.Find(code);
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
        }

        public void createRemoteUser(csDtoUserRemoteSecItem user, ref string err)
        {
            string code = user.Code;
            // If the code "R1" already exists, the already-exists message is set and nothing is
            // added. If the lookup threw, err keeps that message and neither later branch runs,
            // because both need err to be "".
            if (findRemoteUser(code, ref err) != null)
                err = "The remote user " + code + " already exists";
            else if (err == "" && this.oUtilities.addRemoteUser(ref user, ref err) && err == "")
                remoteUsersChanged();
            else if (err == "")
                err = "The remote user " + code + " could not be created";
        }

        public void modifyRemoteUser(csDtoUserRemoteSecItem user, ref string err)
        {
            string code = user.Code;
            // Works as an upsert: an unknown code is handed to createRemoteUser, which looks it up
            // again and raises the change event itself.
            if (findRemoteUser(code, ref err) == null)
            {
                if (err == "") createRemoteUser(user, ref err);
            }
            else if (this.oUtilities.updateRemoteUser(ref user, ref err) && err == "")
                remoteUsersChanged();
            else if (err == "")
                err = "The remote user " + code + " could not be modified";
        }

        public void removeRemoteUser(string code, ref string err)
        {
            if (findRemoteUser(code, ref err) == null)
            {
                if (err == "") err = "The remote user " + code + " does not exist";
            }
            else if (this.oUtilities.deleteRemoteUser(code, ref err) && err == "")
                remoteUsersChanged();
            else if (err == "")
                err = "The remote user " + code + " could not be removed";
        }

        /// <summary>
        /// The list is marked dirty before userListChanged is raised, so a handler that reloads
        /// during the event already sees the flag set.
        /// </summary>
        private void remoteUsersChanged()
        {
            this.oUtilities.setDirtyRemoteUsers();
            if (this.userListChanged != null)
                this.userListChanged(this);
        }

        #endregion

        #region Remote Groups

        public csDtoUserRemoteSecGroupItem[] getRemoteGroupList(ref string err)
        {
            return this.oUtilities.getRemoteGroups(ref err);
        }

        public csDtoUserRemoteSecGroupItem getRemoteGroup(string code, ref string err)
        {
            // Same rules as getRemoteUser, using GroupFind.
            csDtoUserRemoteSecGroupItem group = findRemoteGroup(code, ref err);
            if (group == null && err == "") err = "The remote group " + code + " does not exist";
            return group;
        }

        // the group, or null without an error when there is none
        private csDtoUserRemoteSecGroupItem findRemoteGroup(string code, ref string err)
        {
            // Cleared so that a null return with no message means the group does not exist.
            err = "";
            try
            {
                return this.oAgora.RemoteSecurity.GroupFind(code);
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
        }

        public void createRemoteUserGroup(csDtoUserRemoteSecGroupItem group, ref string err)
        {
            string code = group.Code;
            if (findRemoteGroup(code, ref err) != null)
                err = "The remote group " + code + " already exists";
            else if (err == "" && this.oUtilities.addRemoteGroup(ref group, ref err) && err == "")
                remoteGroupsChanged();
            else if (err == "")
                err = "The remote group " + code + " could not be created";
        }

        public void modifyRemoteUserGroup(csDtoUserRemoteSecGroupItem group, ref string err)
        {
            string code = group.Code;
            // Missing groups are created instead of modified, as with users.
            if (findRemoteGroup(code, ref err) == null)
            {
                if (err == "") createRemoteUserGroup(group, ref err);
            }
            else if (this.oUtilities.updateRemoteGroup(ref group, ref err) && err == "")
                remoteGroupsChanged();
            else if (err == "")
                err = "The remote group " + code + " could not be modified";
        }

        public void removeRemoteGroup(string code, ref string err)
        {
            if (findRemoteGroup(code, ref err) == null)
            {
                if (err == "") err = "The remote group " + code + " does not exist";
            }
            else if (this.oUtilities.deleteRemoteGroup(code, ref err) && err == "")
                remoteGroupsChanged();
            else if (err == "")
                err = "The remote group " + code + " could not be removed";
        }

        /// <summary>
        /// Sets the groups' dirty flag, then raises userGroupListChanged.
        /// </summary>
        private void remoteGroupsChanged()
        {
            this.oUtilities.setDirtyRemoteGroups();
            if (this.userGroupListChanged != null)
                this.userGroupListChanged(this);
        }

        #endregion
    }
}
