/*
 * Caches lists fetched from the csAgora gateway: admin users, users, profiles, remote users,
 * remote groups and logging stores. It also wraps lookup, create, update and delete calls, so
 * failures come back as a null or false return or a message in a ref string instead of an
 * exception. Each list has a dirty flag that starts true. A load refetches only while the flag is
 * set and clears it afterwards, and the set...Changed and setDirty methods, or some mutators, set
 * it again so the next get refetches. The Asynch loaders return nothing and report only by raising
 * their completion event, even after a failure. Fetches and mutations lock the instance, and most
 * cached reads also lock a per-list object, which is taken after the instance lock whenever both
 * are held.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// Handlers receive no sender and no result, so a subscriber reads the refreshed list back
    /// through the matching get method.
    /// </summary>
    internal delegate void UtilitiesEventHandler();

    internal class Utilities
    {
        /// <summary>
        /// Each event is raised after every attempt by its loaders, whether the fetch ran, was
        /// skipped because the cache was clean, or threw; a handler cannot tell these cases apart.
        /// </summary>
        internal event UtilitiesEventHandler userListLoadComplete;
        internal event UtilitiesEventHandler userAdminListLoadComplete;
        internal event UtilitiesEventHandler profileListLoadComplete;
        internal event UtilitiesEventHandler remoteUserListLoadComplete;
        internal event UtilitiesEventHandler remoteGroupListLoadComplete;
        internal event UtilitiesEventHandler loggingListLoadComplete;

        private Gateway.csAgora oAgora = null;
        private Gateway.csLibrary oLibrary = null;
        /// <summary>
        /// All flags start true, so the first get of each list fetches it. A loader clears its flag
        /// only after the fetch returns without throwing.
        /// </summary>
        private bool dirtyUserAdminList = true;
        private bool dirtyUserList = true;
        private bool dirtyProfileList = true;
        private bool dirtyRemoteUserList = true;
        private bool dirtyRemoteGroupList = true;
        private bool dirtyLoggingList = true;
        /// <summary>
        /// Each cached DTO list stays null until its first successful load; callers read its Item
        /// array.
        /// </summary>
        private csDtoUserAdminList userAdminList = null;
        private csDtoUserList userList = null;
        private csDtoUserProfileList profileList = null;
        private csDtoUserRemoteSecList remoteUserList = null;
        private csDtoUserRemoteSecGroupList remoteGroupList = null;
        private csDtoStoreServerList LoggingList = null;

        /// <summary>
        /// Each initializer boxes false into its own object, so these seven fields are distinct
        /// lock targets for the cached list swaps and reads. Their boolean value is never read or
        /// changed.
        /// </summary>
        private object loadingAdminUsers = false;
        private object loadingUsers = false;
        private object loadingAllocation = false;
        private object loadingProfiles = false;
        private object loadingRemoteUsers = false;
        private object loadingRemoteGroups = false;
        private object loadingLoggingList = false;

        #region General Setup Overhead

        /// <summary>
        /// Only stores the two gateway objects; no list is fetched until a load or get method runs.
        /// </summary>
        internal Utilities(Gateway.csAgora oAgora, Gateway.csLibrary oLibrary)
        {
            this.oAgora = oAgora;
            this.oLibrary = oLibrary;
        }

        /// <summary>
        /// The admin-user add, update and delete methods call this after each change, so the next
        /// get of either user list refetches it.
        /// </summary>
        internal void setUsersChanged()
        {
            dirtyUserAdminList = true;
            dirtyUserList = true;
        }
        #endregion

        #region  UserAdmin

        /// <summary>
        /// Refreshes the admin list with ListGetAdmin(true, true) when it is stale and raises
        /// userAdminListLoadComplete afterwards. Any exception is swallowed and the event still
        /// fires. It runs on the calling thread; nothing here starts another.
        /// </summary>
        internal void loadAdminUsersAsynch()
        {
            try
            {
                if (dirtyUserAdminList)
                {
                    lock (this)
                    {
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                        this.userAdminList = this.oAgora.Users.ListGetAdmin(true, true);
                        this.dirtyUserAdminList = false;
                    }
                }
                if (this.userAdminListLoadComplete != null)
                    this.userAdminListLoadComplete();
            }
            catch (Exception e)
            {
                if (this.userAdminListLoadComplete != null)
                    this.userAdminListLoadComplete();
            }
        }
        
        /// <summary>
        /// Synchronous refresh used by getAdminUsers. It clears err first, reports a failure only
        /// by putting the exception message in err, and raises no event.
        /// </summary>
        private void loadAdminUsersSynch(ref String err)
        {
            err = "";
            try
            {
                if (dirtyUserAdminList)
                {
                    lock (this)
                    {
                        this.userAdminList = this.oAgora.Users.ListGetAdmin(true, true);
                        this.dirtyUserAdminList = false;
                    }
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        
        /// <summary>
        /// Returns the cached admin items, loading them first if stale. A load error is rethrown as
        /// an exception so that one catch path sets err and returns null.
        /// </summary>
        internal csDtoUserAdminItem[] getAdminUsers(ref String err)
        {
            err = "";
            try
            {
                loadAdminUsersSynch(ref err);
                if (err != "")
                    throw new System.Exception(err);
                return this.userAdminList.Item;
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
        }

        /// <summary>
        /// Looks the user up directly through the gateway rather than the cache. FindAdmin signals
        /// a miss with an item whose Code is empty, which is turned into null. err is written only
        /// on an exception, so it is not cleared on success.
        /// </summary>
        internal csDtoUserAdminItem getAdminUser(String code, ref String err)
        {
            try
            {
                lock (this)
                {
                    csDtoUserAdminItem retUser = this.oAgora.Users.FindAdmin(code);
                    if (retUser.Code == "")
                        return null;
                    else
                        return retUser;
                }
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
        }

        /// <summary>
        /// Refuses to update a code that FindAdmin cannot find and puts a localized not-found
        /// message in err. Update reports through err without throwing, so the user caches are
        /// marked stale even when Update writes a message there.
        /// </summary>
        internal void updateAdminUser(ref csDtoUserAdminItem user, ref String err)
        {
            try
            {
                lock (this)
                {
                    csDtoUserAdminItem tUser;
                    tUser = this.oAgora.Users.FindAdmin(user.Code);
                    if (tUser.Code == "")
                        throw new System.Exception(this.oAgora.Culture.TransMes("@NOT_FOUND%", "@USER", user.Code, "", "", ""));
                    this.oAgora.Users.Update(ref user, ref err);
                    this.setUsersChanged();
                }
            }
            catch (System.Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Mirrors updateAdminUser with the check reversed: a non-empty Code from FindAdmin means
        /// the name is taken, so it is rejected. Otherwise the user is created and the user caches
        /// are marked stale.
        /// </summary>
        internal void addAdminUser(ref csDtoUserAdminItem user, ref String err)
        {
            try
            {
                lock (this)
                {
                    csDtoUserAdminItem tUser;
                    tUser = this.oAgora.Users.FindAdmin(user.Code);
                    if (tUser.Code != "")
                        throw new System.Exception(this.oAgora.Culture.TransMes("@ALREADY_EXISTS", "@USER_NAME", user.Code, "", ""));
                    this.oAgora.Users.Create(ref user, ref err);
                    this.setUsersChanged();
                }
            }
            catch (System.Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Applies the same existence check before deleting. Delete takes no error string, so err
        /// is set only by the check or by an exception.
        /// </summary>
        internal void deleteAdminUser(String user, ref String err)
        {
            try
            {
                lock (this)
                {
                    csDtoUserAdminItem Tuser;
                    Tuser = this.oAgora.Users.FindAdmin(user);
                    if (Tuser.Code == "")
                        throw new System.Exception(this.oAgora.Culture.TransMes("@NOT_FOUND%", "@USER", user, "", "", ""));
                    this.oAgora.Users.Delete(user);
                    this.setUsersChanged();
                }
            }
            catch (System.Exception e)
            {
                err = e.Message;
            }
        }
        #endregion

        #region User

        /// <summary>
        /// Refreshes the plain user list when stale, holding the instance lock and then
        /// loadingUsers. A reader in getUsers, which locks only loadingUsers, therefore waits until
        /// the new list is in place. userListLoadComplete fires on success and on failure alike.
        /// </summary>
        internal void loadUsersAsynch()
        {
            try
            {
                if (dirtyUserList)
                {
                    lock (this)
                    {
                        lock (this.loadingUsers)
                        {
                            this.userList = this.oAgora.Users.ListGet();
                            this.dirtyUserList = false;
                        }
                    }
                }
                if (this.userListLoadComplete != null)
                    this.userListLoadComplete();
            }
            catch (Exception e)
            {
                if (this.userListLoadComplete != null)
                    this.userListLoadComplete();
            }
        }
        
        /// <summary>
        /// Performs the same refresh as loadUsersAsynch and also returns the Item array, read under
        /// loadingUsers. On any exception it raises the event and returns null without saying why.
        /// </summary>
        internal csDtoUserItem[] loadUsersSynch()
        {
            try
            {
                if (dirtyUserList)
                {
                    lock (this)
                    {
                        lock (this.loadingUsers)
                        {
                            this.userList = this.oAgora.Users.ListGet();
                            this.dirtyUserList = false;
                        }
                    }
                }
                if (this.userListLoadComplete != null)
                    this.userListLoadComplete();
                lock (this.loadingUsers)
                {
                    return this.userList.Item;
                }
            }
            catch (Exception e)
            {
                if (this.userListLoadComplete != null)
                    this.userListLoadComplete();
                return null;
            }
        }
        
        /// <summary>
        /// Loads only when stale, then returns Item. There is no try block here, so anything thrown
        /// while reading userList reaches the caller.
        /// </summary>
        internal csDtoUserItem[] getUsers()
        {
            if (dirtyUserList)
                loadUsersSynch();
            lock (this.loadingUsers)
            {
                return this.userList.Item;
            }
        }
        #endregion

        #region Allocation User List

        /// <summary>
        /// Not cached: every call asks the gateway for the allocation list of the given product,
        /// module and application. It holds the instance lock and then loadingAllocation, and any
        /// failure returns null with no message.
        /// </summary>
        internal String[] loadAllocatedUsers(String productID, short moduleID, csEngineConstants.LS_APPLICATION appID)
        {
            try
            {
                lock (this)
                {
                    lock (this.loadingAllocation)
                    {
                        return this.oAgora.Users.AllocationListGet(productID, moduleID, appID);
                    }
                }
            }
            catch
            {
                return null;
            }
        }

        #endregion

        #region User Profile

        internal void setProfilesChanged()
        {
            dirtyProfileList = true;
        }

        /// <summary>
        /// Profile counterpart of loadUsersAsynch. loadingProfiles guards the swap, and
        /// profileListLoadComplete fires whether or not the fetch succeeds.
        /// </summary>
        internal void loadProfileListAsynch()
        {
            try
            {
                if (dirtyProfileList)
                {
                    lock (this)
                    {
                        lock (this.loadingProfiles)
                        {
                            this.profileList = this.oAgora.UserProfile.ListGet();
                            this.dirtyProfileList = false;
                        }
                    }
                }
                if (this.profileListLoadComplete != null)
                    this.profileListLoadComplete();
            }
            catch (Exception e)
            {
                if (this.profileListLoadComplete != null)
                    this.profileListLoadComplete();
            }
        }
        
        /// <summary>
        /// Refreshes the profile list if stale and returns its Item array read under
        /// loadingProfiles. On an exception it raises the event and returns null.
        /// </summary>
        internal csDtoUserProfileItem[] loadProfileListSynch()
        {
            try
            {
                if (dirtyProfileList)
                {
                    lock (this)
                    {
                        lock (this.loadingProfiles)
                        {
                            this.profileList = this.oAgora.UserProfile.ListGet();
                            this.dirtyProfileList = false;
                        }
                    }
                }
                if (this.profileListLoadComplete != null)
                    this.profileListLoadComplete();
                lock (this.loadingProfiles)
                {
                    return this.profileList.Item;
                }
            }
            catch (Exception e)
            {
                if (this.profileListLoadComplete != null)
                    this.profileListLoadComplete();
                return null;
            }
        }
        
        /// <summary>
        /// Loads only when stale, then reads Item under loadingProfiles with no try block around
        /// it.
        /// </summary>
        internal csDtoUserProfileItem[] getProfiles()
        {
            if (dirtyProfileList)
                loadProfileListSynch();
            lock (this.loadingProfiles)
            {
                return this.profileList.Item;
            }
        }


        /// <summary>
        /// Uses the cached profile list only to decide whether the code exists, then fetches the
        /// full item with UserProfile.Find. err is filled with a not-found message up front and
        /// cleared on a match, so a miss returns null with that message. Matching ignores case, and
        /// the code guest also matches an entry whose Code is empty. For example, code Guest
        /// matches an entry with an empty Code, and Find is then called with Guest as the caller
        /// spelled it.
        /// </summary>
        internal csDtoUserProfileItem getProfile(String code, ref String err)
        {
            if (dirtyProfileList)
                this.loadProfileListSynch();
            // Under Mono the message comes from one literal sentence; otherwise it comes from the
            // @NOT_FOUND% key with its arguments.
            if (this.oLibrary.IsMONO)
                err = this.oAgora.Culture.TransMes("Profile '" + code + "' not found");
            else
                err = this.oAgora.Culture.TransMes("@NOT_FOUND%", "@PROFILE", code, "", "", "");
            csDtoUserProfileItem profile = null;
            // Monitor locks are reentrant, so getUserMapping can call this while it already holds
            // the instance lock.
            lock (this)
            {
                for (int i = 0; i < this.profileList.Item.Length; i++)
                {
                    if (this.profileList.Item[i].Code.ToLower() == code.ToLower() || (code.ToLower() == "guest" && this.profileList.Item[i].Code == ""))
                    {
                        profile = this.oAgora.UserProfile.Find(code);
                        err = "";
                        break;
                    }
                }
            }
            return profile;
        }

        /// <summary>
        /// Calls Find with an asterisk and discards the result; nothing is cached or returned.
        /// </summary>
        internal void getProfileDummy()
        {
            this.oAgora.UserProfile.Find("*");
        }

        /// <summary>
        /// Create reports failure through err. A non-empty err is rethrown so the catch writes the
        /// same text back, and the profile cache is marked stale only when Create leaves err empty.
        /// </summary>
        internal void addProfile(ref csDtoUserProfileItem profile, ref String err)
        {
            try
            {
                lock (this)
                {
                    this.oAgora.UserProfile.Create(ref profile, ref err);
                    if (err != "")
                        throw new System.Exception(err);
                    this.setProfilesChanged();
                }
            }
            catch (System.Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Follows the same pattern as addProfile: the cache is marked stale only when Update
        /// leaves err empty.
        /// </summary>
        internal void updateProfile(ref csDtoUserProfileItem profile, ref String err)
        {
            try
            {
                lock (this)
                {
                    this.oAgora.UserProfile.Update(ref profile, ref err);
                    if (err != "")
                        throw new System.Exception(err);
                    this.setProfilesChanged();
                }
            }
            catch (System.Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Passes err straight to the gateway. Unlike add and update, this leaves dirtyProfileList
        /// unchanged.
        /// </summary>
        internal void deleteProfile(String code, ref String err)
        {
            try
            {
                lock (this)
                {
                    this.oAgora.UserProfile.Delete(code, ref err);
                }
            }
            catch (System.Exception e)
            {
                err = e.Message;
            }
        }

        #endregion

        #region Remote Users

        /// <summary>
        /// Marks both remote caches stale. The remote add, update and delete methods below do not
        /// change any dirty flag themselves.
        /// </summary>
        internal void setRemoteChanged()
        {
            dirtyRemoteUserList = true;
            dirtyRemoteGroupList = true;
        }

        /// <summary>
        /// Remote-user counterpart of loadUsersAsynch. It fetches RemoteSecurity.ListGet under the
        /// instance lock and loadingRemoteUsers, and raises remoteUserListLoadComplete in every
        /// case.
        /// </summary>
        internal void loadRemoteUsersAsynch()
        {
            try
            {
                if (dirtyRemoteUserList)
                {
                    lock (this)
                    {
                        lock (this.loadingRemoteUsers)
                        {
                            this.remoteUserList = this.oAgora.RemoteSecurity.ListGet();
                            this.dirtyRemoteUserList = false;
                        }
                    }
                }
                if (this.remoteUserListLoadComplete != null)
                    this.remoteUserListLoadComplete();
            }
            catch (Exception e)
            {
                if (this.remoteUserListLoadComplete != null)
                    this.remoteUserListLoadComplete();
            }
        }
        
      
        /// <summary>
        /// Refreshes the remote-user list if stale and returns Item read under loadingRemoteUsers.
        /// Exceptions are caught here, the event is raised, and null is returned with no message.
        /// </summary>
        internal csDtoUserRemoteSecItem[] loadRemoteUsersSynch()
        {
            try
            {
                if (dirtyRemoteUserList)
                {
                    lock (this)
                    {
                        lock (this.loadingRemoteUsers)
                        {
                            this.remoteUserList = this.oAgora.RemoteSecurity.ListGet();
                            this.dirtyRemoteUserList = false;
                        }
                    }
                }
                if (this.remoteUserListLoadComplete != null)
                    this.remoteUserListLoadComplete();
                lock (this.loadingRemoteUsers)
                {
                    return this.remoteUserList.Item;
                }
            }
            catch (Exception e)
            {
                if (this.remoteUserListLoadComplete != null)
                    this.remoteUserListLoadComplete();
                return null;
            }
        }
       
        /// <summary>
        /// Loads only when stale. err is written only when an exception reaches this method,
        /// because loadRemoteUsersSynch catches its own.
        /// </summary>
        internal csDtoUserRemoteSecItem[] getRemoteUsers(ref String err)
        {
            try
            {
                if (dirtyRemoteUserList)
                    this.loadRemoteUsersSynch();
                lock (this.loadingRemoteUsers)
                {
                    return this.remoteUserList.Item;
                }
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
        }

        /// <summary>
        /// Returns the gateway's Boolean, with err filled by the gateway. If an exception is
        /// thrown, it returns false with the exception message in err.
        /// </summary>
        internal Boolean addRemoteUser(ref csDtoUserRemoteSecItem user, ref String err)
        {
            try
            {
                Boolean bRet = false;
                lock (this)
                {
                    bRet = this.oAgora.RemoteSecurity.Create(ref user, ref err);
                }
                return bRet;
            }
            catch (System.Exception e)
            {
                err = e.Message;
                return false;
            }
        }

        /// <summary>
        /// Behaves the same as addRemoteUser but calls RemoteSecurity.Update.
        /// </summary>
        internal Boolean updateRemoteUser(ref csDtoUserRemoteSecItem user, ref String err)
        {
            try
            {
                Boolean bRet = false;
                lock (this)
                {
                    bRet = this.oAgora.RemoteSecurity.Update(ref user, ref err);
                }
                return bRet;
            }
            catch (System.Exception e)
            {
                err = e.Message;
                return false;
            }
        }

        /// <summary>
        /// Delete takes no error string, so err is set only by an exception; otherwise the
        /// gateway's Boolean is returned.
        /// </summary>
        internal Boolean deleteRemoteUser(String user, ref String err)
        {
            try
            {
                Boolean bRet = false;
                lock (this)
                {
                    bRet = this.oAgora.RemoteSecurity.Delete(user);
                }
                return bRet;
            }
            catch (System.Exception e)
            {
                err = e.Message;
                return false;
            }
        }

        #endregion

        #region Remote Groups

        /// <summary>
        /// Refreshes the group cache when stale and returns Item read under loadingRemoteGroups.
        /// Unlike the user loaders, it reports a failure in err as well as returning null. It is
        /// the only method that raises remoteGroupListLoadComplete.
        /// </summary>
        internal csDtoUserRemoteSecGroupItem[] loadRemoteGroups(ref String err)
        {
            err = "";
            try
            {
                if (dirtyRemoteGroupList)
                {
                    lock (this)
                    {
                        lock (this.loadingRemoteGroups)
                        {
                            this.remoteGroupList = this.oAgora.RemoteSecurity.GroupListGet();
                            this.dirtyRemoteGroupList = false;
                        }
                    }
                }
                if (this.remoteGroupListLoadComplete != null)
                    this.remoteGroupListLoadComplete();
                lock (this.loadingRemoteGroups)
                {
                    return this.remoteGroupList.Item;
                }
            }
            catch (Exception e)
            {
                err = e.Message;
                if (this.remoteGroupListLoadComplete != null)
                    this.remoteGroupListLoadComplete();
                return null;
            }
        }


        /// <summary>
        /// Loads through loadRemoteGroups only when stale and turns its err into an exception, so
        /// one catch sets err and returns null.
        /// </summary>
        internal csDtoUserRemoteSecGroupItem[] getRemoteGroups(ref String err)
        {
            err = "";
            try
            {
                if (dirtyRemoteGroupList)
                    this.loadRemoteGroups(ref err);
                if (err != "")
                    throw new System.Exception(err);
                lock (this.loadingRemoteGroups)
                {
                    return this.remoteGroupList.Item;
                }
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
        }


        /// <summary>
        /// Returns GroupCreate's result, with err filled by the gateway or by a caught exception;
        /// false on exception.
        /// </summary>
        internal Boolean addRemoteGroup(ref csDtoUserRemoteSecGroupItem group, ref String err)
        {
            try
            {
                Boolean bRet = false;
                lock (this)
                {
                    bRet = this.oAgora.RemoteSecurity.GroupCreate(ref group, ref err);
                }
                return bRet;
            }
            catch (System.Exception e)
            {
                err = e.Message;
                return false;
            }
        }

        /// <summary>
        /// Behaves the same as addRemoteGroup but calls GroupUpdate.
        /// </summary>
        internal Boolean updateRemoteGroup(ref csDtoUserRemoteSecGroupItem group, ref String err)
        {
            try
            {
                Boolean bRet = false;
                lock (this)
                {
                    bRet = this.oAgora.RemoteSecurity.GroupUpdate(ref group, ref err);
                }
                return bRet;
            }
            catch (System.Exception e)
            {
                err = e.Message;
                return false;
            }
        }

        /// <summary>
        /// GroupDelete takes no error string, so err is written only by an exception.
        /// </summary>
        internal Boolean deleteRemoteGroup(String group, ref String err)
        {
            try
            {
                Boolean bRet = false;
                lock (this)
                {
                    bRet = this.oAgora.RemoteSecurity.GroupDelete(group);
                }
                return bRet;
            }
            catch (System.Exception e)
            {
                err = e.Message;
                return false;
            }
        }

        internal void setDirtyRemoteGroups()
        {
            dirtyRemoteGroupList = true;
        }

        internal void setDirtyRemoteUsers()
        {
            dirtyRemoteUserList = true;
        }

        #endregion

        #region Security View

        /// <summary>
        /// Not cached: fetches the security view list under the instance lock on every call and
        /// returns null on any failure, with no message.
        /// </summary>
        internal Agora.Engine.csDtoSecurityViewList getSecurityList()
        {
            try
            {
                csDtoSecurityViewList list = null;
                lock (this)
                {
                    list = this.oAgora.SecurityView.ListGet();
                }
                return list;
            }
            catch (System.Exception)
            {
                return null;
            }
        }

        #endregion

        #region User Mapping

        /// <summary>
        /// Checks that the profile and then the admin user exist before looking up their mapping.
        /// On a miss it replaces whatever getProfile wrote to err with its own not-found message
        /// naming the missing code. Both checks run inside the instance lock, which they take again
        /// reentrantly.
        /// </summary>
        internal Agora.Engine.csDtoUserAdminProductMapping getUserMapping(String userCode, String profileCode, ref String err)
        {
            try
            {
                csDtoUserAdminProductMapping map = null;
                lock (this)
                {
                    if (getProfile(profileCode, ref err) == null)
                    {
                        err = this.oAgora.Culture.TransMes("@NOT_FOUND%", "@PROFILE", profileCode, "", "", "");
                        return null;
                    }
                    else if (getAdminUser(userCode, ref err) == null)
                    {
                        err = this.oAgora.Culture.TransMes("@NOT_FOUND%", "@USER_NAME", userCode, "", "", "");
                        return null;
                    }
                    else
                    {
                        map = this.oAgora.Users.FindAdminMapping(userCode, profileCode);
                    }
                }
                return map;
            }
            catch (System.Exception e)
            {
                err = e.Message;
                return null;
            }
        }

        /// <summary>
        /// Runs the same profile check as getUserMapping, then calls the single-argument
        /// FindAdminMapping keyed by the profile code alone.
        /// </summary>
        internal Agora.Engine.csDtoUserAdminProductMapping getUserMappingProfile(String profileCode, ref String err)
        {
            try
            {
                csDtoUserAdminProductMapping map = null;
                lock (this)
                {
                    if (getProfile(profileCode, ref err) == null)
                    {
                        err = this.oAgora.Culture.TransMes("@NOT_FOUND%", "@PROFILE", profileCode, "", "", "");
                        return null;
                    }
                    else
                    {
                        map = this.oAgora.Users.FindAdminMapping(profileCode);
                    }
                }
                return map;
            }
            catch (System.Exception e)
            {
                err = e.Message;
                return null;
            }
        }

        #endregion

        #region Logging List

        internal void setLoggingListChanged()
        {
            dirtyLoggingList = true;
        }

        /// <summary>
        /// Refreshes the logging store list with Store.Server.Find, using the same two arguments as
        /// the synchronous loader. It replaces LoggingList while holding only the instance lock,
        /// not loadingLoggingList. loggingListLoadComplete fires in every case.
        /// </summary>
        internal void loadLoggingListsAsynch()
        {
            try
            {
                if (dirtyLoggingList)
                {
                    lock (this)
                    {
                        this.LoggingList = this.oAgora.Store.Server.Find(@"AGULOG-", "*");
                        this.dirtyLoggingList = false;
                    }
                }
                if (this.loggingListLoadComplete != null)
                    this.loggingListLoadComplete();
            }
            catch (Exception e)
            {
                if (this.loggingListLoadComplete != null)
                    this.loggingListLoadComplete();
            }
        }

        /// <summary>
        /// Clears err, refreshes the list if stale and returns Item read under loadingLoggingList.
        /// A failure is reported in err, the event is raised, and null is returned.
        /// </summary>
        private csDtoStoreServerItem[] loadLoggingListsSynch(ref String err)
        {
            err = "";
            try
            {
                if (dirtyLoggingList)
                {
                    lock (this)
                    {
                        lock (this.loadingLoggingList)
                        {
                            this.LoggingList = this.oAgora.Store.Server.Find("AGULOG-", "*");
                            this.dirtyLoggingList = false;
                        }
                    }
                }
                if (this.loggingListLoadComplete != null)
                    this.loggingListLoadComplete();
                lock (this.loadingLoggingList)
                {
                    return this.LoggingList.Item;
                }
            }
            catch (Exception e)
            {
                err = e.Message;
                if (this.loggingListLoadComplete != null)
                    this.loggingListLoadComplete();
                return null;
            }
        }

        /// <summary>
        /// Holds the instance lock across the stale check, the load and the read. Every loader of
        /// LoggingList also takes that lock, so no other thread can replace the list in between.
        /// The lock taken inside loadLoggingListsSynch is the same Monitor, reentered.
        /// </summary>
        internal csDtoStoreServerItem[] getLoggingList(ref String err)
        {
            err = "";
            try
            {
                lock (this)
                {
                    if (dirtyLoggingList)
                    {
                        this.loadLoggingListsSynch(ref err);
                        if (err != "")
                            throw new System.Exception(err);
                    }
                    return this.LoggingList.Item;
                }
            }
            catch (Exception e)
            {
                err = e.Message;
                return null;
            }
        }
        #endregion
    }
}
