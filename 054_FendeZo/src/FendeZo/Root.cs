/*
 * Holds one login session for COM clients: a repository data object in m_Data, an optional second
 * SSO data object, and collection objects built on demand from them. Every login path first ends
 * any current session through Init. The basic, custom and change-password paths get an SSO ticket
 * from SSOAuthentication and then hand it to LoginTicket or LoginTicketDirect, which open the data
 * object and log in with that ticket. Collections are created through the class factory on first
 * read, and Logout drops them together with the cache. Transaction calls span the main store and,
 * unless the SSO store type is ActiveDirectory, the SSO store as well, and most public members
 * rethrow failures as COMTreeException.
 */
namespace FendeZo
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.ServerConnect;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Configuration;
    using AlnoLix.Tools.Log;
    using AlnoLix.SSO;
    using System;
    using System.Runtime.InteropServices;
    using System.ComponentModel;
    using System.Linq;
    

    /// <summary>
    /// AutoDual exposes the public members to COM clients through both early and late binding, and
    /// the DispId values on the members below fix their dispatch ids.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual) ,Guid("C20CAD18-EFF6-49e4-824E-7BF51E404AA9"), Description("This is the root object of the whole DWCore object tree. It represents the complete object structure onthe common object store including checkin/checkout, history and property collections."), ComVisible(true)]
    public sealed class Root
    {
        /// <summary>
        /// Receives this root in the constructor; every lazily built collection below is created
        /// through it.
        /// </summary>
        private ClassFactoryManager m_FactoryManager;
        /// <summary>
        /// Set only by Init(string, EDatabaseProviderType), so only by the Direct logins, which
        /// open their data and SSO connections with it; logins by repository name leave it and
        /// m_ConnString untouched.
        /// </summary>
        private DatabaseProviderType m_ProviderType;
        private CacheManager m_CacheManager;
        private string m_ConnString = string.Empty;
        /// <summary>
        /// Main repository data object, null before the first login and after Logout; Init checks
        /// it alongside m_Connected, so an object left from a failed login still gets closed before
        /// the next attempt.
        /// </summary>
        private IDWCoreDataObject m_Data;
        /// <summary>
        /// Created on demand by SsoData; it is either the same reference as m_Data (ActiveDirectory
        /// SSO store) or a separate connection, and Logout relies on that reference comparison so
        /// it doesn't close m_Data twice.
        /// </summary>
        private IDWCoreDataObject m_SsoData;
        /// <summary>
        /// Read from the data object after a successful login and not reset by Logout; User reads
        /// it only while Connected.
        /// </summary>
        private Guid m_UserID;
        /// <summary>
        /// Passed to each Login call and pushed to live data objects by the Culture setter; kept
        /// across logouts.
        /// </summary>
        private string m_Culture = string.Empty;
        /// <summary>
        /// True only between a successful LoginTicket or LoginTicketDirect and the next Logout.
        /// </summary>
        private bool m_Connected;
        /// <summary>
        /// This and the following collection fields are built on first read by their getters;
        /// ClearInternal sets all of them back to null so they are rebuilt for the next session.
        /// </summary>
        private SsoManagement m_SsoMngt;
        private AuthorizationObjects m_AuthObjs;
        private Projects m_Projects;
        private TypeInfo m_TypeInfo;
        private XMLTypes m_XMLTypes;
        private Permissions m_Permissions;
        private RepositoryRoles m_RepositoryRoles;
        private RegisterredApplications m_RegisterredApplications;
        /// <summary>
        /// Empty until a login succeeds, then the ticket that was used; SsoData replays it to log
        /// the separate SSO connection in.
        /// </summary>
        private string m_Ticket = string.Empty;
        /// <summary>
        /// Passed to the basic and custom SSO login calls; null means none, and Logout does not
        /// clear it, so it also applies to later logins.
        /// </summary>
        private string m_ApplicationContext = null;
        
        [Description("This constructor is expecting a class factory which contains the methods to create the collection members.")]
        public Root()
        {
            // The factory gets this root and the cache starts empty; no connection is made until a
            // login method is called.
            m_FactoryManager = new ClassFactoryManager(this);    
            m_CacheManager = new CacheManager();
        }

        internal ClassFactoryManager Factory
        {
            get
            {
                return m_FactoryManager;
            }
        }

        internal CacheManager Cache
        {
            get
            {
                return m_CacheManager;
            }
        }
        
        public string Culture
        {
            [DispId(300000), Description("Sets / Gets the culture code used for creating the error messages. ")]
            get
            {
                return m_Culture;
            }
            set
            {
                try
                {
                    // Stored first so that logins started later pass the new culture; the data
                    // objects are updated only if they already exist.
                    m_Culture = value;

                    if (m_Data != null)
                    {
                        m_Data.Culture(m_Culture);
                    }
                    // Reads the field, not the SsoData property, so changing the culture never
                    // opens the SSO connection.
                    if (m_SsoData != null)
                    {
                        m_SsoData.Culture(m_Culture);
                    }
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }
        internal IDWCoreDataObject Data
        {
            get
            {
                return m_Data;
            }
        }
        
        internal IDWCoreDataObject SsoData
        {
            get
            {
                // Built lazily and only after a login has set m_Data; before that the property
                // returns null.
                if ((m_SsoData == null) && (m_Data != null))
                {
                    DatabaseProviderType type = ((IDWCoreAdmin)m_Data).SSODatabaseType();
                    // For an ActiveDirectory SSO store the main data object also serves SSO
                    // requests, so both fields hold the same object.
                    if (type == DatabaseProviderType.ActiveDirectory)
                    {
                        m_SsoData = m_Data;
                    }
                    else
                    {
                        // Otherwise a second connection is opened from the SSO connection string
                        // and SSO type that the main data object reports. It is logged in with the
                        // stored ticket and culture and an empty repository name, as
                        // LoginTicketDirect does.
                        string str = ((IDWCoreAdmin)m_Data).SSOConnectionString();
                        DWCoreDataConnect connect = new DWCoreDataConnect(str,type);
                        m_SsoData = connect.GetDataObject();
                        m_SsoData.Login(string.Empty, m_Ticket, m_Culture);
                    } 
                }
                return m_SsoData;
            }
        }
        internal Guid UserID
        {
            get
            {
                return m_UserID;
            }
        }
        internal string ConnectionString 
        { 
            get 
            {
                // Reports the SSO connection string held by the main data object, not
                // m_ConnString; m_Data must be set, or the call on the null reference throws
                // NullReferenceException.
                return ((IDWCoreAdmin)m_Data).SSOConnectionString();
            }
        }
        internal DatabaseProviderType ProviderType 
        { 
            get 
            {
                // Like ConnectionString, this asks the main data object, so it requires a prior
                // login.
                return ((IDWCoreAdmin)m_Data).SSODatabaseType();
            }
        }
        public bool Connected
        {
            [DispId(300001), Description("The property returns true if a user logged in within valid credentials.")]
            get
            {
                return m_Connected;
            }
        }
        public Guid CosID
        {
            [DispId(300002), Description("The property returns the unique COS ID. If not connected or in case of errors an Empty value is returned.")]
            get
            {
                // The data object is asked only while connected; otherwise Guid.Empty comes back
                // without touching it.
                if (Connected)
                    return m_Data.CosID();

                return Guid.Empty;
            }
        }
        public AuthorizationObject User
        {
            [DispId(300003), Description("The method returns the curretn logged in user object.")]
            get
            {
                try
                {
                    // The user is looked up by the ID saved at login in the AuthorizationObjects
                    // collection, which this read may first build and load.
                    if( Connected )
                        return AuthorizationObjects.ItemByGuid(UserID);

                    return null;
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }
        
        public SsoManagement SsoManagement
        {
            [DispId(300004), Description("Returns the user management object. It's containing all users, groups and roles defined in the repository.")]
            get
            {
                try
                {
                    // Created once per session and dropped by ClearInternal on Logout, so the next
                    // read after a new login gets a fresh object.
                    if (m_SsoMngt == null)
                    {
                        m_SsoMngt = new SsoManagement(this);
                    }
                    return m_SsoMngt;
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }
        public TypeInfo TypeInfo
        {
            [DispId(300005), Description("Returns the type info object. It is containg all different type informations within the repository.")]
            get
            {
                try
                {
                    // Same per-session caching as SsoManagement.
                    if (m_TypeInfo == null)
                    {
                        m_TypeInfo = new TypeInfo(this);
                    }
                    return m_TypeInfo;
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        public Projects Projects
        {
            [Description("Return the collection of all projects."), DispId(300006)]
            get
            {
                try
                {
                    if (m_Projects == null)
                    {                        
                        // Created with no parent and false as the second factory argument, then
                        // filled by Init with an empty key; later reads return this instance until
                        // Logout.
                        m_Projects = Factory.CreateProjects(null, false);
                        m_Projects.Init(String.Empty);
                    }
                    return m_Projects;
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }

            }
        }

        public AuthorizationObjects AuthorizationObjects
        {
            [DispId(300007), Description("Returns the collection of all available authorization objects.")]
            get
            {
                try
                {
                    if (m_AuthObjs == null)
                    {                        
                        // Also loaded on first use, which may happen indirectly through the User
                        // property.
                        m_AuthObjs = Factory.CreateAuthorizationObjects(null, false);
                        m_AuthObjs.Init(string.Empty);
                    }
                    return m_AuthObjs;
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        public XMLTypes XMLDefinitions
        {
            [DispId(300008), Description("Returns the main collection of all XML definitions.")]
            get
            {
                try
                {
                    if (m_XMLTypes == null)
                    {                        
                        // Unlike Projects and AuthorizationObjects, this is created with true as
                        // the second factory argument; Permissions below does the same.
                        m_XMLTypes =  Factory.CreateXMLTypes(null, true);
                        m_XMLTypes.Init(String.Empty);
                    }
                    return m_XMLTypes;
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        public Permissions Permissions
        {
            [DispId(300009), Description("Returns the main collection of permissions.")]
            get
            {
                try
                {
                    if (m_Permissions == null)
                    {                        
                        m_Permissions= Factory.CreatePermissions(null, true);
                        m_Permissions.Init(String.Empty);
                    }
                    return m_Permissions;
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        public RepositoryRoles RepositoryRoles
        {
            [DispId(300031), Description("Returns the main collection of repository roles.")]
            get
            {
                // Needs a logged-in session, because m_Data is asked about the fixed permission id
                // below before the factory is called.
                if(m_RepositoryRoles==null)
                {
                    // The check result is negated into the second factory argument: a session
                    // holding this permission passes false, any other passes true.
                    Boolean bSysOwner = m_Data.HasPermission("F79BFBC2-D0A9-4968-81C1-72779697845E");
                    m_RepositoryRoles = Factory.CreateRepositoryRoles(null, !bSysOwner);
                    m_RepositoryRoles.Init(String.Empty);
                }
                return m_RepositoryRoles;
            }
        }

        public RegisterredApplications RegisterredApplications
        {
            [Description("Returns the main collection of registerred applications."), DispId(300032)]
            get
            {
                if(m_RegisterredApplications==null)
                {
                    // Same pattern as Projects: no parent, false, then Init with an empty key.
                    m_RegisterredApplications = Factory.CreateRegisterredApplications(null, false);
                    m_RegisterredApplications.Init(String.Empty);
                }
                return m_RegisterredApplications;
            }
        }

        public string[] ActualConfigurations
        {
            [Description("Return the actual configurations into a variant containing a list of configuration names."), DispId(300010)]
            get
            {
                try
                {
                    // Names come from the registrations of the currently loaded configuration and
                    // do not depend on a login; an empty registration list yields an empty array.
                    return (from configuration in DWCoreConfiguration.Singleton.GetCurrentConfiguration().Registrations
                            select configuration.Name).ToArray();
                    
                }
                catch (Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        public string ApplicationContext
        {
            [Description("set or get the optional application context for conditional security. usage: 'app1 name=password;app2 name=password'"), DispId(300040)]
            set { m_ApplicationContext = value;}
            get { return m_ApplicationContext;}
        }

        private void ClearInternal()
        {
            // Dropping the collections makes each getter rebuild against the next session's data
            // object instead of returning objects tied to the closed one.
            m_SsoMngt = null;
            m_AuthObjs = null;
            m_Projects = null;
            m_TypeInfo = null;
            m_XMLTypes = null;
            m_Permissions = null;
            m_RepositoryRoles = null;
            m_RegisterredApplications = null;

            // The cache is cleared in place, so the CacheManager created in the constructor is
            // kept for the next session.
            if (m_CacheManager != null)
            {
                m_CacheManager.Clear();
            }
        }

        [Description("clear all resources"),DispId(300011)]
        public void Clear()
        {
            // Same as Logout with its result discarded; the root can log in again afterwards.
            this.Logout();
        }

        private void Init()
        {
            // Any current session is closed before a new login, so a failed login leaves the root
            // logged out rather than still on the old session.
            if (m_Connected || m_Data != null)
            {
                this.Logout();
            }
        }
        private void Init(string ConnectionString,EDatabaseProviderType ProviderType) 
        {
            // The old session is closed before the provider type is checked, so even a call with
            // an unsupported type ends the current session.
            if (m_Connected || m_Data != null)
            {
                this.Logout();
            }
            m_ConnString = ConnectionString;
            // Maps the public enum to the internal provider type; for example, Oracle9i becomes
            // DatabaseProviderType.Oracle. Any other value throws InvalidDatabaseProviderType,
            // which the calling login wraps in COMTreeException.
            switch (ProviderType)
            {
                case EDatabaseProviderType.SqlServer2000:
                    m_ProviderType = DatabaseProviderType.SqlServer2000;
                    break;

                case EDatabaseProviderType.Oracle9i:
                    m_ProviderType = DatabaseProviderType.Oracle;
                    break;

                default:
                    throw new InvalidDatabaseProviderType();
            }
        }

        [Description("Login using an encrypted sso-ticket and he name of the repository defined in the config file."), DispId(300012)]
        public bool LoginTicket(string repositoryName,string Ticket)
        {
            try
            {
                // Ends any current session; when this is reached through LoginBasic or the other
                // SSO logins, their own Init has already closed it, so there is nothing left to
                // close.
                Init();
                bool loggedIn = false;
                // Cleared up front so that a failed login never leaves the previous ticket
                // readable through Ticket or replayable by SsoData.
                m_Ticket = string.Empty;
                // The data object is opened by repository name, and the same name is passed to
                // Login together with the ticket.
                DWCoreDataConnect DwConnect = new DWCoreDataConnect(repositoryName);
                m_Data = DwConnect.GetDataObject();
                // m_Data is replaced before the result is known. On a false result m_Connected
                // stays false, but m_Data keeps the unconnected object until the next Logout or login.
                loggedIn = m_Data.Login(repositoryName, Ticket, m_Culture);
                if (loggedIn)
                {
                    // Only a successful login records the ticket, user ID and connected state.
                    m_Ticket = Ticket;
                    m_UserID = m_Data.UserID();
                    m_Connected = true;
                    return true;
                }
                return false;
            }            
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        [Description("Login using an encrypted sso-ticket and he name of the repository defined in the config file."), DispId(300013)]
        public bool LoginTicketDirect(string ConnectionString,EDatabaseProviderType ProviderType, string Ticket)
        {
            try
            {
                // Stores the connection string and the mapped provider type, which the constructor
                // call below reads.
                Init(ConnectionString, ProviderType);
                bool loggedIn = false;
                m_Ticket = string.Empty;
                DWCoreDataConnect DwConnect = new DWCoreDataConnect(m_ConnString,m_ProviderType);
                m_Data = DwConnect.GetDataObject();
                // An empty repository name is passed because the connection was given directly.
                loggedIn = m_Data.Login(string.Empty, Ticket, m_Culture);

                if (loggedIn)
                {
                    m_Ticket = Ticket;
                    m_UserID = m_Data.UserID();
                    m_Connected = true;
                    return true;
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }

        [Description("Basic-Authentication login. Needs a valid user-name/password pair and the name of the repository defined in the config file."), DispId(300014)]
        public bool LoginBasic(string repositoryName, string userName, string password)
        {
            try
            {
                Init();                
                // The SSO object turns the user name and password into a ticket, which LoginTicket
                // then redeems; the using block disposes the SSO object after its explicit Close.
                using (SSOAuthentication sso = new SSOAuthentication(repositoryName))
                {
                    if (sso != null)
                    {
                        string ssoTicket = sso.Login(userName, password, m_ApplicationContext);
                        sso.Close();
                        // LoginTicket repeats Init, which does nothing here because the session is
                        // already closed.
                        return LoginTicket(repositoryName, ssoTicket);
                    }
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        [Description("Basic-Authentication login. Needs a valid user-name/password pair and the name of the repository defined in the config file."), DispId(300015)]
        public bool LoginBasicDirect(string ConnectionString,EDatabaseProviderType ProviderType, string userName, string password)
        {
            try
            {
                Init(ConnectionString, ProviderType);
                // Opened with the connection string and provider type that Init just stored.
                using (SSOAuthentication sso = new SSOAuthentication(m_ConnString,m_ProviderType))
                {
                    if (sso != null)
                    {
                        string ssoTicket = sso.Login(userName, password, m_ApplicationContext);
                        sso.Close();
                        // The original arguments are passed on, so LoginTicketDirect repeats the
                        // Init mapping with the same values.
                        return LoginTicketDirect(ConnectionString,ProviderType,ssoTicket);
                    }
                }
                return false;

            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        [Description(" Login the User with his old Password and change it to new Password."), DispId(300027)]
        public bool LoginAndChangePassword(string repositoryName, string userName, string oldPassword, string newPassword)
        {
            try
            {
                Init();
                using (SSOAuthentication sso = new SSOAuthentication(repositoryName))
                {
                    if (sso != null)
                    {
                        // The SSO call checks the old password and sets the new one, returning a
                        // ticket that then logs in as in LoginBasic; no application context is
                        // passed on this path.
                        string ssoTicket = sso.LoginAndChangePassword(userName, oldPassword, newPassword);
                        sso.Close();
                        return LoginTicket(repositoryName, ssoTicket);
                    }
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        [Description ("Disables the user acount."), DispId(300028)]
        public bool DisableAcount(string repositoryName, string userName, string Password)
        {
            // Starts false and is changed only to the SSO call's result.
            bool retVal = false;
            try
            {
                // Ends the current session even though this method does not log in afterwards, so
                // on return the root is logged out whatever the result.
                Init();
                using (SSOAuthentication sso = new SSOAuthentication(repositoryName))
                {
                    if (sso != null)
                    {
                        retVal = sso.LoginAndDisableAccount(userName, Password);
                        sso.Close();
                    }
                }
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
            return retVal;
        }

        [Description("Custom-Authentication login. Logs in with current custom user account (e.g. NT-User). Needs a configuration name defined in the config file."), DispId(300016)]
        public bool LoginCustom(string repositoryName, SsoProviderInfo providerInfo)
        {
            try
            {
                Init();
                using (SSOAuthentication sso = new SSOAuthentication(repositoryName))
                {
                    if (sso != null)
                    {
                        // providerInfo is dereferenced here, so a null argument throws, and the
                        // exception reaches the caller as COMTreeException.
                        string ssoTicket = sso.LoginCustom(providerInfo.ISsoProviderInformation, m_ApplicationContext);
                        sso.Close();
                        return LoginTicket(repositoryName, ssoTicket);
                    }
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        [Description("Custom-Authentication login. Logs in with current custom user account (e.g. NT-User)."), DispId(300017)]
        public bool LoginCustomDirect(string ConnectionString, EDatabaseProviderType ProviderType,SsoProviderInfo providerInfo)
        {
            try
            {
                Init(ConnectionString, ProviderType);
                using (SSOAuthentication sso = new SSOAuthentication(m_ConnString,m_ProviderType))
                {
                    if (sso != null)
                    {
                        // Same flow as LoginCustom, but through the connection stored by Init and
                        // redeemed by LoginTicketDirect.
                        string ssoTicket = sso.LoginCustom(providerInfo.ISsoProviderInformation, m_ApplicationContext);
                        sso.Close();
                        return LoginTicketDirect(ConnectionString,ProviderType,ssoTicket);
                    }
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }

        [Description("Custom-Authentication login. Logs in with current custom user account (e.g. NT-User). Needs a configuration name defined in the config file."), DispId(300018)]
        public bool LoginUserCustom(string repositoryName, SsoProviderInfo providerInfo, string userName, string password, ref string[] AdditionalParameters)
        {
            try
            {
                Init();
                using (SSOAuthentication sso = new SSOAuthentication(repositoryName))
                {
                    if (sso != null)
                    {
                        // The array arrives by reference for COM callers, but this method only
                        // hands it on and never assigns a new array to the parameter.
                        string ssoTicket = sso.LoginCustom(providerInfo.ISsoProviderInformation, userName,password, AdditionalParameters, m_ApplicationContext);
                        sso.Close();
                        return LoginTicket(repositoryName, ssoTicket);
                    }
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        [Description("Custom-Authentication login. Logs in with current custom user account (e.g. NT-User)."), DispId(300019)]
        public bool LoginUserCustomDirect(string ConnectionString, EDatabaseProviderType ProviderType, SsoProviderInfo providerInfo, string userName, string password, string[] AdditionalParameters)
        {
            try
            {
                Init(ConnectionString, ProviderType);
                using (SSOAuthentication sso = new SSOAuthentication(m_ConnString,m_ProviderType))
                {
                    if (sso != null)
                    {
                        // Here the array is taken by value, unlike in LoginUserCustom; otherwise
                        // this is the same flow through the direct connection.
                        string ssoTicket = sso.LoginCustom(providerInfo.ISsoProviderInformation, userName, password, AdditionalParameters, m_ApplicationContext);
                        sso.Close();
                        return LoginTicketDirect(ConnectionString,ProviderType,ssoTicket);
                    }
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        
        [Description("Logs out the connected user. Unsafed changes is going to be lost!"), DispId(300020)]
        public bool Logout()
        {
            try
            {
                LOG.WriteDebug(LogDWCore.COMTREE, "Root.Logout");
                // The session is marked disconnected and the ticket is erased before any Close
                // call, so a Close that throws still leaves Connected false.
                m_Connected = false;
                m_Ticket = string.Empty;
                if (m_SsoData != null)
                {
                    // A shared ActiveDirectory object is not closed here; it is closed once below
                    // as m_Data.
                    if (m_SsoData != m_Data)
                    {
                        m_SsoData.Close();
                    }
                }
                // Reset even if it was never created, so the next SsoData read builds a fresh
                // connection.
                m_SsoData = null;
                if (m_Data != null)
                {
                    m_Data.Close();
                    m_Data = null;
                    // Collections and cache are cleared only when a main data object existed, and
                    // then true is returned; with no data object nothing is closed and the result
                    // is false.
                    ClearInternal();
                    return true;
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        
        public string Ticket
        {
            [DispId(300021), Description("return the current authentication ticket")]
            get
            {
                return m_Ticket;
            }
        }
        [Description("The method returns true if the current user inherits the defined repository permission. The current state of the permission will be inherited from all relevant authorization objects the user is assigned to depending on the sso ticket."), DispId(300022)]
        public bool GetInheritedPermission( Permission Source)
        {
            try
            {
                // A null permission counts as not held, without touching the data object.
                if (Source == null)
                    return false;

                // The identification is passed as upper-cased text; Data must be set, so a login
                // is required.
                return Data.HasPermission(Source.Identification().ToString().ToUpper());
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }

        [Description("Starts a database transaction."), DispId(300023)]
        public void BeginTransaction()
        {
            try
            {
                // Does nothing when not connected, without reporting it.
                if (Connected)
                {
                    m_Data.BeginTransaction();
                    // A separate SSO store gets its own transaction through SsoData, which may
                    // open the SSO connection at this point; with an ActiveDirectory store the
                    // shared object already has one.
                    if (((IDWCoreAdmin)m_Data).SSODatabaseType() != DatabaseProviderType.ActiveDirectory)
                    {
                        SsoData.BeginTransaction();
                    }
                }
            }            
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }

        }
        [Description("Commits the current database transaction."), DispId(300024)]
        public void CommitTransaction()
        {
            try
            {
                if (Connected)
                {
                    // Tracks progress for the handler: 0 means the main commit failed, 1 that it
                    // succeeded, and 2 that the SSO commit was also attempted.
                    Int32 Actual = 0;
                    try
                    {
                        m_Data.CommitTransaction();
                        Actual = 1;
                        if (((IDWCoreAdmin)m_Data).SSODatabaseType() != DatabaseProviderType.ActiveDirectory)
                        {
                            Actual = 2;
                            SsoData.CommitTransaction();
                        }
                    }
                    catch (DWCoreInvalidOperationException ex)
                    {
                        // Only when the main commit failed is the SSO transaction rolled back;
                        // once the main store has committed, nothing is rolled back. For example,
                        // an SSO commit failure leaves Actual at 2 and keeps the main store's
                        // changes.
                        if (Actual == 0)
                        {
                            if (((IDWCoreAdmin)m_Data).SSODatabaseType() != DatabaseProviderType.ActiveDirectory)
                            {
                                SsoData.RollbackTransaction();
                            }
                        }
                        // Rethrown to the outer handler, which wraps it in COMTreeException like
                        // any other exception from the commit.
                        throw ex;
                    }
                }
            }            
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        [Description("Rolls back the current database transaction."), DispId(300025)]
        public void RollbackTransaction()
        {
            try
            {
                if (Connected)
                {
                    // Main store first, then the separate SSO store if there is one; a
                    // disconnected root does nothing.
                    m_Data.RollbackTransaction();
                    if (((IDWCoreAdmin)m_Data).SSODatabaseType() != DatabaseProviderType.ActiveDirectory)
                    {
                        SsoData.RollbackTransaction();
                    }
                }
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
        [Description("The method returns true if there is currently an active transaction."), DispId(300026)]
        public bool InTransaction()
        {
            try
            {
                if (Connected)
                {
                    // True if either store reports an open transaction; reading SsoData may open
                    // the SSO connection, and for ActiveDirectory both sides are the same object.
                    return m_Data.InTransaction() || SsoData.InTransaction();
                }
                return false;
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }

        [DispId(300030), Description("The method returns true if at least one inner transaction has been rollbacked.In this case the outer transaction has to rollback also.")]
        public bool InnerTransactionRollbacked()
        {
            // Asks only the main data object, and returns false when not connected.
            return Connected?m_Data.InnerTransactionRollbacked():false;
        }
    }
}
