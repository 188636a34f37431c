/*
 * Decides whether a machine-wide security configuration is present and, if so, uses reflection to
 * reach a plugin client security service and ask it about the current or given user. Each public
 * method runs the same chain: hasGlobalSecurity finds the config file, getPluginFolder reads the
 * plugin folder from it, initGlobalSecurity hooks assembly resolution and creates the client
 * service, and one private worker does the query. Every worker closes the service and unhooks the
 * resolver in its finally block, so the chain must be rerun from the start for each request. The
 * outcome of the last request is kept in _result and read back through getResult.
 */
using System;
using System.Reflection;
using System.IO;
using System.Xml;

namespace Agora.GlobalSecurity.Authentication
    {
    /// <summary>
    /// Values are implicit and consecutive: LOGON_SUCCESS 0, LOGON_CANCELLED 1, LOGON_FAILED 2,
    /// LOGON_NOTMAPPED 3, LOGON_ERR 4; getResult hands callers these integers, so reordering or
    /// inserting members changes what callers receive.
    /// </summary>
    public enum RETURNSTATE
        {
        LOGON_SUCCESS = 0,
        LOGON_CANCELLED,
        LOGON_FAILED,
        LOGON_NOTMAPPED,
        LOGON_ERR
        };
    /// <summary>
    /// Holds per-request state in fields that each public call overwrites, so one instance serves
    /// one request at a time and getResult reflects only the most recent call.
    /// </summary>
    public class Authentication
        {
        #region Class variables
        /// <summary>
        /// Set only by hasGlobalSecurity when the config file exists; getPluginFolder loads this
        /// path, so it stays empty until a successful hasGlobalSecurity call.
        /// </summary>
        private string _configFile = "";
        /// <summary>
        /// Plugin folder without a trailing backslash, set by getPluginFolder; initGlobalSecurity
        /// and the resolver append a backslash and a file name to it.
        /// </summary>
        private string _pluginDest = "";
        private Assembly _assClient = null;
        /// <summary>
        /// Supplies the shared parameter, service interface and group types that every worker looks
        /// up by full name.
        /// </summary>
        private Assembly _assCommon = null;
        /// <summary>
        /// Created by the factory in initGlobalSecurity; every worker invokes methods on it and
        /// then calls Close on it in its finally block.
        /// </summary>
        private object _clientService = null;
        /// <summary>
        /// Starts as LOGON_ERR, so getResult returns 4 if no public query has run yet.
        /// </summary>
        private RETURNSTATE _result = RETURNSTATE.LOGON_ERR;
        #endregion
        #region Private methods
        /** *******************************************************
         * \brief Method to check for Global Security and it's existens
         * \Constraints -
         * \Return 1 - Global Security exists
         *         0 - Global Security does not exist. Standalone logon
         * ********************************************************* */
        private bool hasGlobalSecurity()
            {
            // The common application data folder is machine-wide rather than per user, so every
            // account on the machine sees the same configuration.
            string dir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);
            string configLocation = dir + "\\LansaRio\\Security";

            // The folder and the file are checked separately, but either one missing gives the
            // same false result.
            if (!Directory.Exists(configLocation))
                return false;
            if (!File.Exists(configLocation + "\\Global.config"))
                return false;
            // Stored only after both checks pass, which is what makes getPluginFolder depend on
            // this method having returned true first.
            _configFile = configLocation + "\\Global.config"; // Sparar foer anvandning senare
            return true;
            }
        /** *******************************************************
         * \brief Method to get the client plugin folder
         * \Constraints -
         * \Return Plugin folder, empty if it is not configured
         * ********************************************************* */
        private string getPluginFolder()
            {
            XmlDocument xmlDoc = new XmlDocument();
            // A missing or malformed file makes Load throw, and nothing here catches it, so the
            // exception reaches the public caller.
            xmlDoc.Load(_configFile);
            // Searches the whole document by tag name, so the element may sit at any depth; only
            // the first match is used.
            XmlNodeList elemList = xmlDoc.GetElementsByTagName("plugindir");
            if (elemList.Count == 0) // Tagen tillhor inte filen eller ar inte korrekt namngiven
                return "";
            // InnerText is taken as is, with no trimming of whitespace around the path.
            _pluginDest = elemList[0].InnerText; // Sparas for framtida bruk
            // Removes one trailing backslash so later concatenation does not double it, e.g. a
            // configured value "D:\plug\" becomes "D:\plug" and the client library path becomes
            // "D:\plug\" plus the file name.
            if (_pluginDest.EndsWith("\\"))
                _pluginDest = _pluginDest.Substring(0, _pluginDest.Length - 1);
            return _pluginDest;
            }
        /** *******************************************************
         * \brief Method to load the plugin assemblies and it's dependencies and create a global security object
         * \Constraints -
         * \Return 1 - Assembly loaded, global security object available
         *         0 - Bad upload, omething is wrong
         * ********************************************************* */
        private bool initGlobalSecurity()
            {
            try
                {
                // Registered before the loads so dependencies of the plugin assemblies can be
                // found in the plugin folder; it is removed only in the workers' finally blocks,
                // and each call here adds another registration.
                AppDomain.CurrentDomain.AssemblyResolve +=new ResolveEventHandler(CurrentDomain_AssemblyResolve);
                // LoadFrom takes an explicit file path, so both libraries must sit directly in the
                // configured plugin folder.
                _assClient = Assembly.LoadFrom(_pluginDest + "\\LansaRio.Security.Client.dll");
                _assCommon = Assembly.LoadFrom(_pluginDest + "\\LansaRio.Security.Common.dll");
                // If the type name is not found GetType returns null, CreateInstance then throws,
                // and the catch below turns that into false.
                Type tFactory = _assClient.GetType("LansaRio.Security.Client.ClientSecurityServiceFactory");
                object ofactoryInstance = Activator.CreateInstance(tFactory);
                MethodInfo mCreateClientService = tFactory.GetMethod("CreateClientService");
                // The factory method is invoked with no arguments; its return value becomes the
                // service object that all workers use.
                _clientService = mCreateClientService.Invoke(ofactoryInstance, null);
                return true;
                }
            catch (Exception)
                {
                // Any failure in loading, type lookup or creation produces false, which the public
                // methods report as LOGON_ERR.
                return false;
                }
            }
        /** *******************************************************
         * \brief Method to load an assembly when it's needed dynamically
         * \Constraints Called when the runtime fails to resolve an assembly
         * \Return -
         * ********************************************************* */
        Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
            {
            Assembly result = null;
            // A display name without a comma has no version or culture part, so the whole string
            // is passed to LoadFrom as a path.
            if (args.Name.IndexOf(',') < 0) // namnet tillhor inte en assembly. det kan bara vara appens namn
                result = Assembly.LoadFrom(args.Name);
            else
                {
                string tempName = args.Name.Substring(0, args.Name.IndexOf(','));
                try
                    {
                    if(result == null) // Ladda dll genom namn
                        result = Assembly.LoadFrom(_pluginDest + "\\" + tempName + ".dll");
                    }
                catch (Exception)
                    {
                    // A failed first load is followed by one more attempt on the same path; if
                    // that also throws, null is returned and the runtime raises its normal load
                    // failure.
                    try
                        { // Ladda i systemets plugin-folder
                        result = Assembly.LoadFrom(_pluginDest + "\\" + tempName + ".dll");
                        }
                    catch (Exception) // Inte hittat dllen
                        {
                        result = null;
                        }
                    }
               }
                // Returning null tells the runtime this handler could not supply the assembly.
                return result;
            }
        /** *******************************************************
         * \brief Login with vision username / password if given
         * \Constraints -
         * \Returns
         * ********************************************************* */
        RETURNSTATE findVisionUser(string username, string password, ref string returnName)
            {
            // One MethodInfo variable is reused for every reflective step, including the Close
            // call in the finally block.
            MethodInfo method = null;
            // Skapa authenticationparameters
            try
                {
                Type tauthParam = _assCommon.GetType("LansaRio.Security.Common.AuthenticationParameters");
                object oAuthParamInstance = Activator.CreateInstance(tauthParam);
                method = tauthParam.GetMethod("CreateServiceParameters");
                // Builds non-interactive parameters from the given credentials; the two strings
                // are passed in username, password order to CreateServiceParameters.
                object authParam = method.Invoke(oAuthParamInstance, new object[] { username, password });

                // Autentisera anvandare med service-parametrarna
                method = _assCommon.GetType("LansaRio.Security.Common.ISecurityService").GetMethod("AuthenticateUser");
                object authInfo = method.Invoke(_clientService, new object[] { authParam });

                // Läs och analysera authenticationinfo
                method = authInfo.GetType().GetMethod("get_Authenticated");
                // A null authentication result is treated as a cancelled logon with an empty name.
                if (authInfo == null)
                    {
                    returnName = "";
                    return RETURNSTATE.LOGON_CANCELLED;
                    }

                // When not authenticated the Status value decides the outcome: a status of 101,
                // the local named CANCELED, gives LOGON_CANCELLED, and any other status gives
                // LOGON_FAILED.
                if (!(Convert.ToBoolean(method.Invoke(authInfo, null))))
                    {
                    returnName = "";
                    method = authInfo.GetType().GetMethod("get_Status");
                    Int32 result = Convert.ToInt32(method.Invoke(authInfo, null)), CANCELED = 101;

                    if (result == CANCELED)
                        return RETURNSTATE.LOGON_CANCELLED;
                    else
                        return RETURNSTATE.LOGON_FAILED;
                    }

                // Vi har lyckats autentisera anvandaren
                method = authInfo.GetType().GetMethod("get_User");
                object user = method.Invoke(authInfo, null);
                method = user.GetType().GetMethod("get_Properties");
                object props = method.Invoke(user, null);
                // Chooses the indexer overload that takes a string key, so the property bag is
                // read by name.
                method = props.GetType().GetMethod("get_Item", new Type[] { typeof(string) });
                object vUser = method.Invoke(props, new object[] { "vision.user.userID" });
                // An authenticated user who has no mapped user id property yields LOGON_NOTMAPPED,
                // not a failure.
                if (vUser == null)
                    {
                    returnName = "";
                    return RETURNSTATE.LOGON_NOTMAPPED;
                    }

                // Vi har en annvandare i globala och ska kolla upp visionanvandaren
                method = vUser.GetType().GetMethod("get_Value");
                string visionUserName = (string)method.Invoke(vUser, null);
                // A property that exists but holds null or an empty string is also treated as not
                // mapped.
                if (visionUserName == null || visionUserName == "")
                    {
                    returnName = "";
                    return RETURNSTATE.LOGON_NOTMAPPED; // Behover inte ha en visionanvandare under global, men maste ha en for att forts. var den kommer ifran
                    }

                // returnName is the only output that carries data; the public caller gets this
                // name and the status separately.
                returnName = visionUserName; // Returnera namnet paa visionanvandaren
                return RETURNSTATE.LOGON_SUCCESS; // Lyckades
                }
            catch (Exception)
                {
                // Every exception thrown in the reflective chain, including one from a missing
                // type or member, ends here as LOGON_ERR with an empty name.
                returnName = "";
                return RETURNSTATE.LOGON_ERR;
                }
            finally
                {
                // Close runs on every exit path, including the success path and the early returns;
                // errors from it are swallowed so they cannot replace the status already returned.
                try
                    {
                    Type tServiceLocal = _assCommon.GetType("LansaRio.Security.Common.ISecurityService");
                    method = tServiceLocal.GetMethod("Close");
                    method.Invoke(_clientService, null);
                    }
                catch (Exception)
                    {

                    }
                // A delegate built from the same method and target compares equal, so this removes
                // one earlier registration from initGlobalSecurity.
                AppDomain.CurrentDomain.AssemblyResolve -= new ResolveEventHandler(CurrentDomain_AssemblyResolve);
                }
            }
        /** *******************************************************
         * \brief Force autologon and login with windows user
         * \Constraints -
         * \Returns
         * ********************************************************* */
        RETURNSTATE findVisionUser(bool silent, ref string username)
            {
            MethodInfo method = null;
            // Skapa authenticationparameters
            try
                {
                Type tauthParam = _assCommon.GetType("LansaRio.Security.Common.AuthenticationParameters");
                object oAuthParamInstance = Activator.CreateInstance(tauthParam);
                // Interactive parameters are created with no arguments, so identity comes from the
                // service's own logon handling rather than from credentials passed in.
                method = tauthParam.GetMethod("CreateInteractiveParameters"); // Vision ska ha login forsok
                object authParam = method.Invoke(oAuthParamInstance, null);

                // In silent mode interaction is switched off, so the service must identify the
                // user without showing its logon form; otherwise the parameters keep whatever
                // interaction setting they were created with.
                if (silent)
                    {
                    method = authParam.GetType().GetMethod("set_AllowInteraction");
                    method.Invoke(authParam, new object[] { false }); // Hindra login i global form
                    }

                // Autentisera anvandare med service-parametrarna
                method = _assCommon.GetType("LansaRio.Security.Common.ISecurityService").GetMethod("AuthenticateUser");
                object authInfo = method.Invoke(_clientService, new object[] { authParam });

                // Läs och analysera authenticationinfo
                method = authInfo.GetType().GetMethod("get_Authenticated");
                // From here on the outcome mapping matches the credential overload: null gives
                // cancelled, status 101 gives cancelled, other unauthenticated states give failed,
                // and a missing or empty mapped id gives not mapped.
                if (authInfo == null)
                    {
                    username = "";
                    return RETURNSTATE.LOGON_CANCELLED;
                    }

                if (!(Convert.ToBoolean(method.Invoke(authInfo, null))))
                    {
                    username = "";
                    method = authInfo.GetType().GetMethod("get_Status");
                    Int32 result = Convert.ToInt32(method.Invoke(authInfo, null)), CANCELED = 101;

                    if (result == CANCELED)
                        return RETURNSTATE.LOGON_CANCELLED;
                    else
                        return RETURNSTATE.LOGON_FAILED;
                    }

                // Vi har lyckats autentisera anvandaren
                method = authInfo.GetType().GetMethod("get_User");
                object user = method.Invoke(authInfo, null);
                method = user.GetType().GetMethod("get_Properties");
                object props = method.Invoke(user, null);
                method = props.GetType().GetMethod("get_Item", new Type[] { typeof(string) });
                object vUser = method.Invoke(props, new object[] { "vision.user.userID" });
                if (vUser == null)
                    {
                    username = "";
                    return RETURNSTATE.LOGON_NOTMAPPED;
                    }

                // Vi har en annvandare i globala och ska kolla upp visionanvandaren
                method = vUser.GetType().GetMethod("get_Value");
                string visionUserName = (string)method.Invoke(vUser, null);
                if (visionUserName == null || visionUserName == "")
                    {
                    username = "";
                    return RETURNSTATE.LOGON_NOTMAPPED; // Behover inte ha en visionanvandare under global, men maste ha en for att forts. var den kommer ifran
                    }

                // On success username receives the mapped name; on every other path it is set to
                // an empty string.
                username = visionUserName; // Returnera namnet paa visionanvandaren
                return RETURNSTATE.LOGON_SUCCESS; // Lyckades
                }
            catch (Exception)
                {
                username = "";
                return RETURNSTATE.LOGON_ERR;
                }
            finally
                {
                try
                    {
                    Type tServiceLocal = _assCommon.GetType("LansaRio.Security.Common.ISecurityService");
                    method = tServiceLocal.GetMethod("Close");
                    method.Invoke(_clientService, null);
                    }
                catch (Exception)
                    {

                    }
                AppDomain.CurrentDomain.AssemblyResolve -= new ResolveEventHandler(CurrentDomain_AssemblyResolve);
                }
            }
        /** *******************************************************
         * \brief Checks if current user is a usermanager admin or not
         * \Constraints -
         * \Returns
         * ********************************************************* */
        RETURNSTATE isAdminUser(ref bool admin)
            {
            MethodInfo method = null;
            // Skapa authenticationparameters
            try
                {
                // Force autologin - (Autologin)
                Type tauthParam = _assCommon.GetType("LansaRio.Security.Common.AuthenticationParameters");
                object oAuthParamInstance = Activator.CreateInstance(tauthParam);
                method = tauthParam.GetMethod("CreateInteractiveParameters"); // Vision ska ha login forsok
                object authParam = method.Invoke(oAuthParamInstance, null);
                method = authParam.GetType().GetMethod("set_AllowInteraction");
                // Interaction is always turned off here, so the admin check only succeeds for a
                // user the service can identify without a prompt.
                method.Invoke(authParam, new object[] { false }); // Hindra login i global form

                // Autentisera anvandare med service-parametrarna
                method = _assCommon.GetType("LansaRio.Security.Common.ISecurityService").GetMethod("AuthenticateUser");
                object authInfo = method.Invoke(_clientService, new object[] { authParam });

                // Läs och analysera authenticationinfo
                method = authInfo.GetType().GetMethod("get_Authenticated");
                if (authInfo == null)
                    {
                    // On the cancelled and failed paths admin is left unchanged, so the public
                    // caller's false stands.
                    return RETURNSTATE.LOGON_CANCELLED;
                    }

                if (!(Convert.ToBoolean(method.Invoke(authInfo, null))))
                    {
                    return RETURNSTATE.LOGON_FAILED;
                    }

                //////////////////////
                // Kollar nu admin //
                ////////////////////
                method = authInfo.GetType().GetMethod("get_User");
                object user = method.Invoke(authInfo, null);

                Type tUserGrps = _assCommon.GetType("LansaRio.Security.Common.GlobalUserGroups");
                // Both fields are read as static fields, hence the null target; the first gives
                // the shared group registry and the second gives the admin group's security id.
                object gGroupInstance = tUserGrps.GetField("Instance").GetValue(null);
                object secId = tUserGrps.GetField("USER_ADMIN_GROUP_GUID").GetValue(null);
                method = _assCommon.GetType("LansaRio.Security.Common.GlobalUserGroups").GetMethod("get_UserGroups");
                object grps = method.Invoke(gGroupInstance, null);
                // The indexer overload is picked by the security id type from the common library,
                // so the id found above is used as the key.
                method = grps.GetType().GetMethod("get_Item", new Type[] { _assCommon.GetType("LansaRio.Security.Common.SecurityId") });
                object usrGrp = method.Invoke(grps, new object[] { secId }); // Totalt global anvandargrupp
                // Includes is looked up by the runtime types of the service and the user, so it
                // must have an overload with parameters matching those exact types.
                method = usrGrp.GetType().GetMethod("Includes", new Type[] { _clientService.GetType(), user.GetType() });
                object local_admin = method.Invoke(usrGrp, new object[] { _clientService, user });
                // admin is written only on this success path, after the membership check has
                // returned.
                admin = Convert.ToBoolean(local_admin);
                return RETURNSTATE.LOGON_SUCCESS; // Lyckades
                }
            catch (Exception)
                {
                // Any exception, including a missing group type or field, gives LOGON_ERR and
                // leaves admin as it was.
                return RETURNSTATE.LOGON_ERR;
                }
            finally
                {
                try
                    {
                    Type tServiceLocal = _assCommon.GetType("LansaRio.Security.Common.ISecurityService");
                    method = tServiceLocal.GetMethod("Close");
                    method.Invoke(_clientService, null);
                    }
                catch (Exception)
                    {

                    }
                AppDomain.CurrentDomain.AssemblyResolve -= new ResolveEventHandler(CurrentDomain_AssemblyResolve);
                }
            }
        /** *******************************************************
         * \brief Find the users preferedlanguage
         * \Constraints -
         * \Returns Languag key
         * ********************************************************* */
        RETURNSTATE findLanguageKey(ref string language)
            {
            MethodInfo method = null;
            // Skapa authenticationparameters
            try
                {
                // Force autologin - (Autologin)
                Type tauthParam = _assCommon.GetType("LansaRio.Security.Common.AuthenticationParameters");
                object oAuthParamInstance = Activator.CreateInstance(tauthParam);
                method = tauthParam.GetMethod("CreateInteractiveParameters"); // Vision ska ha login forsok
                object authParam = method.Invoke(oAuthParamInstance, null);
                method = authParam.GetType().GetMethod("set_AllowInteraction");
                // As in isAdminUser, the user is identified without a prompt; if that fails no
                // language lookup happens.
                method.Invoke(authParam, new object[] { false }); // Hindra login i global form

                // Autentisera anvandare med service-parametrarna
                method = _assCommon.GetType("LansaRio.Security.Common.ISecurityService").GetMethod("AuthenticateUser");
                object authInfo = method.Invoke(_clientService, new object[] { authParam });

                // Läs och analysera authenticationinfo
                method = authInfo.GetType().GetMethod("get_Authenticated");
                if (authInfo == null)
                    {
                    language = "";
                    return RETURNSTATE.LOGON_CANCELLED;
                    }

                if (!(Convert.ToBoolean(method.Invoke(authInfo, null))))
                    {
                    language = "";
                    return RETURNSTATE.LOGON_FAILED;
                    }

                // Vi har lyckats autentisera anvandaren
                method = authInfo.GetType().GetMethod("get_User");
                object user = method.Invoke(authInfo, null);
                method = user.GetType().GetMethod("get_Properties");
                object props = method.Invoke(user, null);
                method = props.GetType().GetMethod("get_Item", new Type[] { typeof(string) });
                // Reads the preferred language property from the same string-keyed property bag
                // used for the mapped user id.
                object gUser = method.Invoke(props, new object[] { "core.preferedlanguage" });
                // A missing property and an empty value both give LOGON_NOTMAPPED with an empty
                // language key.
                if (gUser == null)
                    {
                    language = "";
                    return RETURNSTATE.LOGON_NOTMAPPED;
                    }

                // Las anvandarens spraknyckel
                method = gUser.GetType().GetMethod("get_Value");
                string userLanguageKey = (string)method.Invoke(gUser, null);
                // Användaren är inte mappad mot global och visions språk
                if (userLanguageKey == null || userLanguageKey == "")
                    {
                    language = "";
                    return RETURNSTATE.LOGON_NOTMAPPED;
                    }

                // The key is returned exactly as stored; no format or case change is applied.
                language = userLanguageKey; // Returnera spraknyckeln
                return RETURNSTATE.LOGON_SUCCESS; // Lyckades
                }
            catch (Exception)
                {
                language = "";
                return RETURNSTATE.LOGON_ERR;
                }
            finally
                {
                try
                    {
                    Type tServiceLocal = _assCommon.GetType("LansaRio.Security.Common.ISecurityService");
                    method = tServiceLocal.GetMethod("Close");
                    method.Invoke(_clientService, null);
                    }
                catch (Exception)
                    {

                    }
                AppDomain.CurrentDomain.AssemblyResolve -= new ResolveEventHandler(CurrentDomain_AssemblyResolve);
                }
            }
        /** *******************************************************
         * \brief Find the server id, create it if it is missing
         * \Constraints -
         * \Returns Server id
         * ********************************************************* */
        RETURNSTATE findServerID(ref string serverID)
            {
            MethodInfo method = null;
            try
                {
                // Skaffa globalproperty serverID
                Type tGlobalProps = _assCommon.GetType("LansaRio.Security.Common.GlobalProperties");
                // Unlike the other workers, this one authenticates no user; it reads global
                // properties straight from the service object.
                method = _clientService.GetType().GetMethod("get_GlobalProps");
                object gProperty = method.Invoke(_clientService, null);
                method = gProperty.GetType().GetMethod("Load",new Type[] { typeof(string) });
                // The property is loaded by name before the indexer reads it, so the indexer below
                // returns the stored entry.
                method.Invoke(gProperty, new object[] { "vision.serverID" });
                method = gProperty.GetType().GetMethod("get_Item");
                object gServerID = method.Invoke(gProperty, new object[] { "vision.serverID" });

                method = gServerID.GetType().GetMethod("get_Value");
                object oServerID = method.Invoke(gServerID, null);
                // A null or empty stored value means no server id exists yet, so a new one is
                // created and saved.
                if (oServerID == null || (string)oServerID == "")
                    {
                    // Skapa ny guid!
                    string newServerId = Guid.NewGuid().ToString("D");
                    method = gServerID.GetType().GetMethod("set_Value");
                    method.Invoke(gServerID, new object[] { newServerId });
                    method = gProperty.GetType().GetMethod("Update");
                    // The modified entry is passed to Update to persist the new value.
                    method.Invoke(gProperty, new object[] { gServerID });

                    method = gProperty.GetType().GetMethod("get_Item");
                    gServerID = method.Invoke(gProperty, new object[] { "vision.serverID" });

                    method = gServerID.GetType().GetMethod("get_Value");
                    oServerID = method.Invoke(gServerID, null);
                    // The entry is read back and compared with the generated id; if storage
                    // returns a different value the call reports LOGON_ERR with an empty id
                    // instead of handing out an unsaved one.
                    if ((string)oServerID != newServerId)
                        {
                        serverID = "";
                        return RETURNSTATE.LOGON_ERR;
                        }
                    }
                // Vi har nu lyckats andra eller hamta upp servernamnet
                serverID = (string)oServerID;
                return RETURNSTATE.LOGON_SUCCESS; // Lyckades
                }
            catch (Exception)
                {
                serverID = "";
                return RETURNSTATE.LOGON_ERR;
                }
            finally
                {
                try
                    {
                    Type tServiceLocal = _assCommon.GetType("LansaRio.Security.Common.ISecurityService");
                    method = tServiceLocal.GetMethod("Close");
                    method.Invoke(_clientService, null);
                    }
                catch (Exception)
                    {

                    }
                AppDomain.CurrentDomain.AssemblyResolve -= new ResolveEventHandler(CurrentDomain_AssemblyResolve);
                }
            }
        #endregion
        #region Public methods
        /** *******************************************************
         * \brief Public method to call process
         * \Returns -
         * ********************************************************* */
        public bool usingGlobalSecurity()
            {
            // Also sets _configFile as a side effect when the file is found.
            return hasGlobalSecurity();
            }
        /// <summary>
        /// Returns the id, or an empty string on any failure; the status is read separately through
        /// getResult.
        /// </summary>
        public string getServerID()
            {
            string uName = "";
            // Each setup step that fails sets LOGON_ERR and returns early, so setup failures never
            // produce any other status.
            if (!hasGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
            // Must run after hasGlobalSecurity, because it loads the config path that call stored.
            string pluginDest = getPluginFolder();
            if (pluginDest == null || pluginDest == "")
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
            // Must run after getPluginFolder, because it builds the library paths from the stored
            // plugin folder.
            if (!initGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
            // The worker's status replaces _result, so a success here overwrites any earlier
            // error.
            _result = findServerID(ref uName);
            return uName;
            }
        /// <summary>
        /// silentMode is passed straight on; true prevents the logon form from being shown during
        /// identification.
        /// </summary>
        public string getVisionUser(bool silentMode)
            {
            string uName = "";
            if (!hasGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
            string pluginDest = getPluginFolder();
            if (pluginDest == null || pluginDest == "")
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
            if (!initGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
            // The returned name is empty on every non-success status, so callers need getResult to
            // tell cancelled, failed and not mapped apart.
            _result = findVisionUser(silentMode, ref uName);
            return uName;
            }
        /// <summary>
        /// Authenticates with explicit credentials rather than the current session; the setup chain
        /// is the same as in the other public methods.
        /// </summary>
        public string getVisionUser(string globalUser, string globalPassword)
            {
            string uName = "";
            if (!hasGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
            string pluginDest = getPluginFolder();
            if (pluginDest == null || pluginDest == "")
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
            if (!initGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return uName;
                }
             _result = findVisionUser(globalUser, globalPassword, ref uName);
            return uName;
            }
        /// <summary>
        /// Exposes the enum as its integer value, e.g. 3 for LOGON_NOTMAPPED, for callers that do
        /// not reference the enum.
        /// </summary>
        public int getResult()
            {
            return (int)_result;
            }
        /// <summary>
        /// A false result does not mean the user is not an admin unless getResult also reports 0,
        /// since every failure also returns false.
        /// </summary>
        public bool isUserAdmin()
            {
            bool admin = false;
            if (!hasGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return admin;
                }
            string pluginDest = getPluginFolder();
            if (pluginDest == null || pluginDest == "")
                {
                _result = RETURNSTATE.LOGON_ERR;
                return admin;
                }
            if (!initGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return admin;
                }
            // admin is changed only when the worker reaches its membership check; all other paths
            // leave it false.
            _result = isAdminUser(ref admin);
            return admin;

            }
        /// <summary>
        /// Returns the stored language key or an empty string; an empty key with status 3 means the
        /// user has no stored preference.
        /// </summary>
        public string currentUserLanguageKey()
            {
            string language = "";
            if (!hasGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return language;
                }
            string pluginDest = getPluginFolder();
            if (pluginDest == null || pluginDest == "")
                {
                _result = RETURNSTATE.LOGON_ERR;
                return language;
                }
            if (!initGlobalSecurity())
                {
                _result = RETURNSTATE.LOGON_ERR;
                return language;
                }
            // Like the other public methods, this ends with the service closed and the resolver
            // unhooked, so a further call reruns the full setup.
            _result = findLanguageKey(ref language);
            return language;

            }
        #endregion
        }
    }
