namespace FendeZo
{
    using AlnoLix.SSO.Configuration;
    using AlnoLix.SSO;
    using AlnoLix.SSOAuthentication;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Configuration;
    using AlnoLix.Tools.Windows;
    using Dorveren.BI.Repository.Sso;
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using System.ComponentModel;
    using System.Linq;

    /// <summary>
    /// This class contains the SSO (single sign on) Custom user/Custom group/ manual user/ manual group/sso role and sso permission management.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual), Guid("91182BCB-A58E-4e7b-A089-2EC47F1A8A06"),
    Description("This class contains the SSO (single sign on) Custom user/Custom group/ manual user/ manual group/sso role and sso permission management."), ComVisible(true)]
    public class SsoManagement
    {
        /// <summary>
        /// Every collection field below starts null and is built on first access by its property,
        /// then kept for the lifetime of this object.
        /// </summary>
        Root m_Root;
        SsoRoles m_SsoRoles;
        SsoManualUsers m_SsoManualUsers;
        SsoManualGroups m_SsoManualGroups;
        SsoCustomUsers m_SsoCustomUsers;
        SsoCustomGroups m_SsoCustomGroups;
        SsoPermissions m_SsoPermissions;
        SsoProviders m_SsoProviders;
        SsoPropertyDefinitionSets m_SsoPropertyDefinitionSets;
        SsoGlobalPropertyValues m_SsoGlobalPropertyValues;

        /// <summary>
        /// Only the repository root is stored here; no collection is loaded until one of the
        /// properties is read.
        /// </summary>
        internal SsoManagement(Root root)
        {
            m_Root = root;
        }

        /// <summary>
        /// transfer the different types of defined authentication objects like windows user, windows groups, manual user and manual groups to the authorization collection.
        /// </summary>
        [DispId(300000), Description("transfer the different types of defined authentication objects like windows user, windows groups, manual user and manual groups to the authorization collection.")]
        public void TransferAuthenticationObjectsToAuthorization()
        {
            // Any failure is rethrown wrapped in a COMTreeException, the pattern this class uses
            // so COM callers get one exception type.
            try
            {
                ((AlnoLix.ServerAPI.Database.IDWCoreAdministration)m_Root.Data).TransferAuthenticationObjectsToAuthorizationObjects();
                // The type information is refreshed before the object collection so that the
                // reloaded objects are matched against the new authorization types.
                m_Root.TypeInfo.AuthorizationObjectTypes.Refresh(true);
                m_Root.AuthorizationObjects.Refresh(true);
                // These four collections are refreshed only if they already exist or are created
                // now by their getters; each getter builds and initializes its collection on first
                // use.
                ManualUsers.Refresh(true);
                ManualGroups.Refresh(true);
                CustomUsers.Refresh(true);
                CustomGroups.Refresh(true);
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }
        /// <summary>
        /// Obsolete method. Use ChangePassword(string OldPassword, string NewPassword) instead.
        /// </summary>
        /// <param name="NewPassword"></param>
        /// <returns></returns>
        [DispId(300001), Description("Obsolete method. Use ChangePassword(string OldPassword, string NewPassword) instead."), Obsolete("Use ChangePassword(string OldPassword, string NewPassword) instead.")]
        public bool ChangePassword(string NewPassword)
        {
            // This overload always throws; it stays so its COM dispatch id and signature remain
            // available to existing callers.
            throw new COMTreeException(new DWCoreMethodIsObsoleteException("bool ChangePassword(string NewPassword)"));
        }

        /// <summary>
        /// retrieve information about a possible valid SsoProvider dll.
        /// </summary>
        /// <param name="Path">Path to the dll</param>
        [DispId(300002), Description("retrieve information about a possible valid SsoProvider dll.")]
        public SsoProviderInfo GetSsoProviderInformation(string Path)
        {
            // This method always throws, whatever path is passed.
            throw new COMTreeException(new DWCoreMethodIsObsoleteException("GetSsoProviderInformation"));
        }

        /// <summary>
        /// register one valid SsoProvider dll and store all neccessary information on it for all database versions.
        /// </summary>
        /// <param name="Path">Path to the dll</param>
        [DispId(300003), Description("register one valid SsoProvider dll and store all neccessary information on it for all database versions.")]
        public SsoProviderInfo RegisterSsoProvider(string Path, bool FullNameOnly)
        {
            // A null version is passed through; the overload below then registers for every known
            // version.
            return RegisterSsoProvider(Path, null, FullNameOnly);
        }

        /// <summary>
        /// register one valid SsoProvider dll and store all neccessary information on it for one or all database versions.
        /// </summary>
        /// <param name="Path">Path to the dll</param>
        [DispId(300021), Description("register one valid SsoProvider dll and store all neccessary information on it for one or all database versions.")]
        public SsoProviderInfo RegisterSsoProvider(string Path, string version, bool FullNameOnly)
        {
            try
            {
                // Without the 'Administrate SSO' permission or a data connection nothing is
                // registered and null is returned, not an exception.
                if (this.HasAdminRight() && (m_Root.Data != null))
                {
                    // The given path is mapped to every entry of Versions, or to the one whose Name
                    // is the given version; the FullNameOnly argument is not read.
                    Dictionary<AlnoLix.ServerAPI.Database.ISsoProviderVersion, string> pathPerVersion =
                        new Dictionary<AlnoLix.ServerAPI.Database.ISsoProviderVersion, string>();
                    foreach (AlnoLix.ServerAPI.Database.ISsoProviderVersion providerVersion in ((AlnoLix.ServerAPI.Database.ISsoProviderManager)m_Root.SsoData).Versions)
                    {
                        if (version == null || providerVersion.Name == version)
                        {
                            pathPerVersion.Add(providerVersion, Path);
                        }
                    }
                    ISsoProviderInformation ProviderInformation = ((AlnoLix.ServerAPI.Database.ISsoProviderManager)m_Root.SsoData).RegisterSsoProvider(pathPerVersion);
                    // A null result from the manager also ends in a null return rather than an
                    // empty info object.
                    if (ProviderInformation != null)
                    {
                        return new SsoProviderInfo(ProviderInformation);
                    }
                }
                return null;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }
        /// <summary>
        /// register default SsoProvider dlls versioned per database interface and store all neccessary information on it.
        /// </summary>
        [DispId(300024), Description("register default SsoProvider dlls versioned per database interface and store all neccessary information on it.")]
        public SsoProviderInfo RegisterSsoProviderVersioned(string path, string drivername, bool FullNameOnly)
        {
            try
            {
                // Callers without the admin right get null back, just like callers without a data
                // connection.
                if (this.HasAdminRight() && (m_Root.Data != null))
                {
                    ISsoProviderInformation ProviderInformation = ((AlnoLix.ServerAPI.Database.ISsoProviderManager)m_Root.SsoData).RegisterSsoProvider(path, drivername);
                    if (ProviderInformation != null)
                    {
                        return new SsoProviderInfo(ProviderInformation);
                    }
                }
                return null;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// update a valid SsoProvider dll and store all neccessary information on it for all database versions.
        /// </summary>
        /// <param name="Path">Path to the dll</param>
        [DispId(300004), Description("update a valid SsoProvider dll and store all neccessary information on it for all database versions.")]
        public void UpdateSsoProvider(SsoProviderInfo ProviderInfo, string Path, bool FullNameOnly)
        {
            // A null version is passed through; the overload below does not read version or
            // FullNameOnly.
            UpdateSsoProvider(ProviderInfo, Path, null, FullNameOnly);
        }

        /// <summary>
        /// update a valid SsoProvider dll and store all neccessary information on it for one or all database versions.
        /// </summary>
        /// <param name="Path">Path to the dll</param>
        [DispId(300022), Description("update a valid SsoProvider dll and store all neccessary information on it for one or all database versions.")]
        public void UpdateSsoProvider(SsoProviderInfo ProviderInfo, string Path, string version, bool FullNameOnly)
        {
            try
            {
                // Without the admin right or a data connection the call returns silently and
                // nothing is updated.
                if (this.HasAdminRight() && (m_Root.Data != null))
                {
                    ((AlnoLix.ServerAPI.Database.ISsoProviderManager)m_Root.SsoData).UpdateSsoProvider(ProviderInfo.ISsoProviderInformation, Path);
                }
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// returning the list of available default driver types.
        /// </summary>
        [DispId(300023), Description("returning the list of available default driver types.")]
        public string[] GetDriverTypes(string path)
        {
            try
            {
                // Starts as an empty array so callers without the admin right get zero driver
                // types instead of null.
                string[] driverTypes = new string[] { };
                if (this.HasAdminRight() && (m_Root.Data != null))
                {
                    driverTypes = SsoDefinition.GetDriverTypes(path).ToArray();
                }
                return driverTypes;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// update a valid SsoProvider dll and store all neccessary information on it.
        /// </summary>
        [DispId(300005), Description("update a valid SsoProvider dll and store all neccessary information on it.")]
        public void UnregisterSsoProvider(SsoProviderInfo ProviderInfo)
        {
            try
            {
                // Without the admin right or a data connection the call returns silently and the
                // provider stays registered.
                if (this.HasAdminRight() && (m_Root.Data != null))
                {
                    ((AlnoLix.ServerAPI.Database.ISsoProviderManager)m_Root.SsoData).UnregisterSsoProvider(ProviderInfo.ISsoProviderInformation);
                }
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// returning the whole list of available SsoProviderInfo objects
        /// </summary>
        [DispId(300006), Description("returning the whole list of available SsoProviderInfo objects")]
        public SsoProviderInfo[] GetSsoProviderInformations(string repositoryName)
        {
            try
            {
                // A fresh SSOAuthentication is opened for the named repository and disposed by the
                // using block, even if reading the providers throws.
                using (AlnoLix.SSO.SSOAuthentication sec = new AlnoLix.SSO.SSOAuthentication(repositoryName))
                {
                    if (sec != null)
                    {
                        ISsoProviderInformations colInfos = sec.GetSsoProviderInformations();
                        // The result array is sized to the collection count; an empty provider
                        // list yields an empty array, not null.
                        SsoProviderInfo[] infos = new SsoProviderInfo[colInfos.Count];
                        for (int i = 0; i <= colInfos.Count - 1; i++)
                        {
                            infos[i] = new SsoProviderInfo(colInfos[i]);
                        }
                        // Close is called explicitly before returning, in addition to the Dispose
                        // at the end of the using block.
                        sec.Close();
                        return infos;
                    }
                }
                return null;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }
        /// <summary>
        /// returning the whole list of available SsoProviderInfo objects
        /// </summary>
        [DispId(300007), Description("returning the whole list of available SsoProviderInfo objects")]
        public SsoProviderInfo[] GetSsoProviderInformationsDirect(string ConnectionString, EDatabaseProviderType ProviderType)
        {
            AlnoLix.Tools.Configuration.DatabaseProviderType DBProviderType;
            try
            {
                // MsSql is preset so the variable is definitely assigned; every value not listed
                // in the switch throws before it is used.
                DBProviderType = AlnoLix.Tools.Configuration.DatabaseProviderType.MsSql;
                switch (ProviderType)
                {
                    case EDatabaseProviderType.SqlServer2000:
                        DBProviderType = AlnoLix.Tools.Configuration.DatabaseProviderType.MsSql;
                        break;
                    case EDatabaseProviderType.Oracle9i:
                        DBProviderType = AlnoLix.Tools.Configuration.DatabaseProviderType.Oracle;
                        break;
                    default:
                        // Only the two listed enum values are accepted; any other provider type
                        // raises InvalidDatabaseProviderType.
                        throw new InvalidDatabaseProviderType();
                }

                // The false argument is passed unchanged to the SSOAuthentication constructor;
                // this path uses a raw connection string rather than a repository name.
                using (AlnoLix.SSO.SSOAuthentication sec = new AlnoLix.SSO.SSOAuthentication(ConnectionString, DBProviderType, false))
                {
                    if (sec != null)
                    {
                        ISsoProviderInformations colInfos = sec.GetSsoProviderInformations();
                        SsoProviderInfo[] infos = new SsoProviderInfo[colInfos.Count];
                        for (int i = 0; i <= colInfos.Count - 1; i++)
                        {
                            infos[i] = new SsoProviderInfo(colInfos[i]);
                        }
                        sec.Close();
                        return infos;
                    }
                }
                return null;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }
        /// <summary>
        /// Returns the providers of the live SSO data, or null when there is no data connection.
        /// </summary>
        internal ISsoProviderInformations SsoProviderInformations
        {
            get
            {
                try
                {
                    if (m_Root.Data != null)
                    {
                        return ((AlnoLix.ServerAPI.Database.ISsoProviderManager)m_Root.SsoData).Providers;
                    }
                    else
                    {
                        return null;
                    }
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }
        /// <summary>
        /// Check wether the current user inherits the sso permission 'Administrate SSO'
        /// </summary>
        /// <returns>bool</returns>
        [DispId(300008), Description("Check wether the current user inherits the sso permission 'Administrate SSO'")]
        public bool HasAdminRight()
        {
            try
            {
                // No data connection is treated as no permission, so every admin-gated method here
                // quietly does nothing.
                if (m_Root.Data != null)
                {
                    return ((AlnoLix.ServerAPI.Database.IDWCoreSSO)m_Root.SsoData).HasSsoPermission(AlnoLix.ServerAPI.Database.SsoPermissionType.Administrate);
                }
                else
                {
                    return false;
                }
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }
        /// <summary>
        /// returns the list of manual users.
        /// </summary>
        [DispId(300009), Description("returns the list of manual users.")]
        public SsoManualUsers ManualUsers
        {
            get
            {
                try
                {
                    // The collection is created once, and is read-only when the current user lacks
                    // the admin right at that moment; the flag is not re-evaluated later.
                    if (m_SsoManualUsers == null)
                    {
                        // The parent is null and the empty string passed to Init is the same for
                        // every collection property in this class.
                        m_SsoManualUsers = m_Root.Factory.CreateSsoManualUsers(null, !HasAdminRight());
                        m_SsoManualUsers.Init(string.Empty);
                    }
                    return m_SsoManualUsers;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// Returns the list of manual groups.
        /// </summary>
        [DispId(300010), Description("Returns the list of manual groups.")]
        public SsoManualGroups ManualGroups
        {
            get
            {
                try
                {
                    if (m_SsoManualGroups == null)
                    {
                        m_SsoManualGroups = m_Root.Factory.CreateSsoManualGroups(null, !HasAdminRight());
                        m_SsoManualGroups.Init(string.Empty);
                    }
                    return m_SsoManualGroups;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// Returns the list of registered SSO Custom user.
        /// </summary>
        [DispId(300011), Description("Returns the list of registered SSO Custom user.")]
        public SsoCustomUsers CustomUsers
        {
            get
            {
                try
                {
                    if (m_SsoCustomUsers == null)
                    {
                        m_SsoCustomUsers = m_Root.Factory.CreateSsoCustomUsers(null, !HasAdminRight());
                        m_SsoCustomUsers.Init(string.Empty);
                    }
                    return m_SsoCustomUsers;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// Returns the list of registered SSO Custom groups.
        /// </summary>
        [DispId(300012), Description("Returns the list of registered SSO Custom groups.")]
        public SsoCustomGroups CustomGroups
        {
            get
            {
                try
                {
                    if (m_SsoCustomGroups == null)
                    {
                        m_SsoCustomGroups = m_Root.Factory.CreateSsoCustomGroups(null, !HasAdminRight());
                        m_SsoCustomGroups.Init(string.Empty);
                    }
                    return m_SsoCustomGroups;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// returns the list of static SSO roles.
        /// </summary>
        [DispId(300013), Description("returns the list of static SSO roles.")]
        public SsoRoles Roles
        {
            get
            {
                try
                {
                    if (m_SsoRoles == null)
                    {
                        m_SsoRoles = m_Root.Factory.CreateSsoRoles(null, !HasAdminRight());
                        m_SsoRoles.Init(string.Empty);
                    }
                    return m_SsoRoles;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// returns the list of registered sso providers in form of an assembly.
        /// </summary>
        [DispId(300014), Description("returns the list of registered sso providers in form of an assembly.")]
        public SsoProviders Providers
        {
            get
            {
                try
                {
                    if (m_SsoProviders == null)
                    {
                        m_SsoProviders = m_Root.Factory.CreateSsoProviders(null, !HasAdminRight());
                        m_SsoProviders.Init(string.Empty);
                    }
                    return m_SsoProviders;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// returns the list of static SSO permissions.
        /// </summary>
        [DispId(300015), Description("returns the list of static SSO permissions.")]
        public SsoPermissions Permissions
        {
            get
            {
                try
                {
                    if (m_SsoPermissions == null)
                    {
                        // Permissions are always created read-only, even for administrators.
                        m_SsoPermissions = m_Root.Factory.CreateSsoPermissions(null, true);
                        m_SsoPermissions.Init(string.Empty);
                    }
                    return m_SsoPermissions;
                }
                catch (Exception e)
                {
                    throw new COMTreeException(e);
                }
            }
        }

        /// <summary>
        /// returns the list of SSO property definition sets.
        /// </summary>
        [DispId(300025), Description("returns the list of SSO property definition sets.")]
        public SsoPropertyDefinitionSets SsoPropertyDefinitionSets
        {
            get
            {
                // Unlike the other getters, this one has no try/catch, so errors reach the caller
                // unwrapped.
                if (m_SsoPropertyDefinitionSets == null)
                {
                    m_SsoPropertyDefinitionSets = m_Root.Factory.CreateSsoPropertyDefinitionSets(null, !HasAdminRight());
                    m_SsoPropertyDefinitionSets.Init(string.Empty);
                }
                return m_SsoPropertyDefinitionSets;
            }
        }

        /// <summary>
        /// returns the list of global SSO values on SSO property definition.
        /// </summary>
        [DispId(300026), Description("returns the list of global SSO values on SSO property definition.")]
        public SsoGlobalPropertyValues SsoGlobalPropertyValues
        {
            get
            {
                // No try/catch here either, so exceptions are not wrapped in COMTreeException.
                if (m_SsoGlobalPropertyValues == null)
                {
                    m_SsoGlobalPropertyValues = m_Root.Factory.CreateSsoGlobalPropertyValues(null, !HasAdminRight());
                    m_SsoGlobalPropertyValues.Init(string.Empty);
                }
                return m_SsoGlobalPropertyValues;
            }
        }

        /// <summary>
        /// The method returns true if the current user inherits the defined SSO permission. The current state of the
        /// permission will be inherited from all relevant authorization objects the user is assigned
        /// to depending on the sso ticket.
        /// </summary>
        /// <param name="Source">Definition of the SsoPermission.</param>
        /// <returns>bool</returns>
        [DispId(300016), Description(@"The method returns true if the current user inherits the defined SSO permission. The current state of the permission will be inherited from all relevant authorization objects the user is assigned to depending on the sso ticket.")]
        public bool GetInheritedPermission(SsoPermission Source)
        {
            try
            {
                // A null permission counts as not granted rather than as an error.
                if (Source == null)
                    return false;
                // The permission is looked up by its identification in upper case, so the check
                // does not depend on the case of the stored identifier.
                return ((AlnoLix.ServerAPI.Database.IDWCoreSSO)m_Root.SsoData).HasSsoPermission(Source.Identification().ToString().ToUpper());
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Set the password of the current user if the user is of type User/password and inherits the permission 'Set Password'.
        /// </summary>
        /// <param name="OldPassword">Old password</param>
        /// <param name="NewPassword">New password</param>
        /// <returns>Changing password sucessfully or not</returns>
        [DispId(300017), Description("Set the password of the current user if the user is of type User/password and inherits the permission 'Set Password'.")]
        public bool ChangePassword(string OldPassword, string NewPassword)
        {
            bool ret = false;
            try
            {
                // The result comes straight from the SSO data layer; a false result is returned as
                // is, and only exceptions are wrapped.
                ret = m_Root.SsoData.ChangePassword(OldPassword, NewPassword);
                return (ret);
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Set the password of the defined user if the user is of type User/password and if the current
        /// user inherits the permission 'Sso Admin'.
        /// </summary>
        /// <param name="user">tpoint to SsoManualUser object</param>
        /// <param name="NewPassword"></param>
        /// <returns>Changing password sucessfully or not</returns>
        [DispId(300018), Description("Set the password of the defined user if the user is of type User/password and if the current user inherits the permission 'Sso Admin'.")]
        public bool ChangePassword(SsoManualUser user, string NewPassword)
        {
            bool ret = false;
            // There is no try/catch here, and a null user fails on reading user.ID.
            ret = m_Root.SsoData.ChangePassword(user.ID, NewPassword);
            return (ret);
        }

        /// <summary>
        /// return the windows string identifier (SID) for a valid windows user account name, otherwise null.Username and password are used to define additional PDC credentials. Both should be null on default.
        /// </summary>
        /// <param name="UserAccountName">windows user account name</param>
        /// <param name="Username">PDC credential</param>
        /// <param name="Password">PDC credential</param>
        /// <returns>sid</returns>
        [DispId(300019), Description("return the windows string identifier (SID) for a valid windows user account name, otherwise null.Username and password are used to define additional PDC credentials. Both should be null on default.")]
        public string GetWindowsUserAccountSid(string UserAccountName, string Username, string Password)
        {
            // Null Username and Password are passed through so the lookup uses the default
            // credentials.
            return WindowsAccount.GetUserAccountSid(UserAccountName, Username, Password);
        }

        /// <summary>
        /// return the windows string identifier (SID) for a valid windows user account name, otherwise null.Username and password are used to define additional PDC credentials. Both should be null on default.
        /// </summary>
        /// <param name="GroupAccountName">windows group account name</param>
        /// <param name="Username">PDC credential</param>
        /// <param name="Password">PDC credential</param>
        /// <returns>sid</returns>
        [DispId(300020), Description("return the windows string identifier (SID) for a valid windows user account name, otherwise null.Username and password are used to define additional PDC credentials. Both should be null on default.")]
        public string GetWindowsGroupAccountSid(string GroupAccountName, string Username, string Password)
        {
            return WindowsAccount.GetGroupAccountSid(GroupAccountName, Username, Password);
        }

        #region SSO-ADDON
        /// <summary>
        /// This method returns a CAS PT (proxy ticket) for a specific service.
        /// This works only, in case of user logged in as a Dorveren CAS user and if the CAS Broker has been setup correctly.
        /// </summary>
        /// <param name="service">name of the service for which to create the PT</param>
        /// <returns>string</returns>
        [DispId(300030), Description("This method returns a CAS PT (proxy ticket) for a specific service.This works only, in case of user logged in as a Dorveren CAS user and if the CAS Broker has been setup correctly.")]
        public string CasProxyTicket(string service)
        {
            string ret = string.Empty;
            // No try/catch here, so errors from the data layer reach COM callers unwrapped.
            ret = m_Root.SsoData.CasProxyTicket(service);
            return (ret);
        }

        /// <summary>
        /// return the class with Dorveren SSO provider setting information
        /// </summary>
        [DispId(300031), Description("return the class with Dorveren SSO provider setting information")]
        public DorverenCasSetting DorverenSsoSetting()
        {
            // This method always throws.
            throw new COMTreeException(new DWCoreMethodIsObsoleteException("DorverenSsoSetting"));
        }

        #endregion

        /// <summary>
        /// returning the whole list of available SsoProviderInfo objects
        /// </summary>
        [DispId(300040), Description("returning the whole list of available SsoProviderInfo objects")]
        public SsoProviderInfos GetSsoProviderInfos(string repositoryName)
        {
            SsoProviderInfos ret = new SsoProviderInfos();
            // If GetSsoProviderInformations returns null, reading list.Length throws a
            // NullReferenceException.
            SsoProviderInfo[] list = GetSsoProviderInformations(repositoryName);
            for (int i = 0; i < list.Length; i++)
            {
                ret.Add(list[i]);
            }
            return ret;
        }

        /// <summary>
        /// returning the whole list of available SsoProviderInfo objects
        /// </summary>
        [DispId(300041), Description("returning the whole list of available SsoProviderInfo objects")]
        public SsoProviderInfos GetSsoProviderInfosDirect(string ConnectionString, EDatabaseProviderType ProviderType)
        {
            SsoProviderInfos ret = new SsoProviderInfos();
            // A null result from the direct lookup would make list.Length throw here.
            SsoProviderInfo[] list = GetSsoProviderInformationsDirect(ConnectionString, ProviderType);
            for (int i = 0; i < list.Length; i++)
            {
                ret.Add(list[i]);
            }
            return ret;
        }
    }
}
