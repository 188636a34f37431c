/*
 * Runs one web session's conversation with the reporting backend. Each public method builds a
 * command object, executes it and passes it to HandleExecuteCommandResult, which throws on an
 * error status. Report results are then written as HTML into the shared working folder under a
 * name made of session ID, instance ID and timestamp, and that name is returned. Login is a fixed
 * chain: constructor, makeContextUrl, SetProperties, SetLoginSessionVariables, doLogin,
 * SetUserRegionalSettings; doDirectLink drives the whole chain from request parameters. The static
 * path fields and the session counter are shared by every connector, while LogOut restores the
 * "Still unknown" values that IsAlreadyLoggedOut tests.
 */
using System;
using System.Text.RegularExpressions;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Web;
using System.Xml;
using System.Threading;

// reporting namespaces
using Torvodex.onVision.InteropWebHost;
using AlnoLix.Tools;
using AlnoLix.Tree;

namespace Torvodex.onVision.WebServices
{
    #region Main Class TORVODEXConnector ...
    /// <summary>
    /// Holds the login, report and regional state for the session ID passed to its constructor, and
    /// is the single entry point through which pages reach the backend commands. Most members read
    /// HttpContext.Current, so they must run inside a request that has session state.
    /// </summary>
    public class TORVODEXConnector
    {
        // constants for Commands

        #region Command names (these must match on the backend side)

        private const string S_TORVODEX_ONVISION_REPORT_FILE_TAIL = "_report.html";

        /// <summary>
        /// Each value is a command name that has to match the backend side exactly, so a changed
        /// spelling still compiles but no longer pairs with its handler.
        /// </summary>
        private const string S_TORVODEX_ONVISION_CMD_CONTEXT_DATA = "ContextData";
        private const string S_TORVODEX_ONVISION_CMD_LOGIN = "Login";
        private const string S_TORVODEX_ONVISION_CMD_INFO_TREE = "InfoTree";
        private const string S_TORVODEX_ONVISION_CMD_LOAD_REPORT = "LoadReport";
        private const string S_TORVODEX_ONVISION_CMD_LOAD_REPORTSPECIAL = "LoadReportSpecial";
        private const string S_TORVODEX_ONVISION_CMD_ACT_INFO_POV_TREE = "ActInfoPovTree";
        private const string S_TORVODEX_ONVISION_CMD_ACT_INFO_LV_TREE = "ActInfoLvTree";
        private const string S_TORVODEX_ONVISION_CMD_GENERAL = "General";
        private const string S_TORVODEX_ONVISION_CMD_POV_SELECTION_CHANGE = "PovSelChange";
        private const string S_TORVODEX_ONVISION_CMD_LV_SELECTION_CHANGE = "ListViewSelChange";
        private const string S_TORVODEX_ONVISION_CMD_DRILL_JUMP = "DrillJump";
        private const string S_TORVODEX_ONVISION_CMD_DRILL_DOWN = "DrillDown";
        private const string S_TORVODEX_ONVISION_CMD_BUTTON_CLICK = "ButtonClick";
        private const string S_TORVODEX_ONVISION_CMD_GET_DATABASES = "GetDatabases";
        private const string S_TORVODEX_ONVISION_CMD_CHANGE_ALIAS_PASSWORDS = "ChangeAliasPasswords";
        private const string S_TORVODEX_ONVISION_CMD_SET_DATABASES = "SetDatabases";
        private const string S_TORVODEX_ONVISION_CMD_CHANGE_TMP_ALIAS_PWDS = "ChangeTmpAliasPasswords";
        private const string S_TORVODEX_ONVISION_CMD_CHANGE_PASSWORD = "ChangePassword";
        private const string S_TORVODEX_ONVISION_CMD_WRITE_BACK = "WriteBack";
        private const string S_TORVODEX_ONVISION_CMD_GET_FAILED_CONN = "GetFailedConnections";
        private const string S_TORVODEX_ONVISION_CMD_PICKLIST_MEMBER_CHANGE = "PickListMemberChange";
        private const string S_TORVODEX_ONVISION_CMD_PICKLIST_MEMBER_COLLAPSE = "PickListMemberCollapse";
        private const string S_TORVODEX_ONVISION_CMD_PICKLIST_MEMBER_EXPAND = "PickListMemberExpand";
        private const string S_TORVODEX_ONVISION_CMD_FINISHJUMP_CLICK = "FinishJump";
        private const string S_TORVODEX_ONVISION_CMD_EXPORT_TO_EXCEL = "ExportToExcel";

        // with onVision 8.1 new commands for internal plugin pick list manager
        private const string S_TORVODEX_ONVISION_CMD_GET_PL_ATTRIBUTES = "GetPickListAttributes";
        /// <summary>
        /// Pick-list manager command names. They are listed with the other names so that the whole
        /// set that must match the backend stays in one place.
        /// </summary>
        private const string S_TORVODEX_ONVISION_CMD_PL_GET_ALL_ELEMENTS = "PickListGetAllElements";
        private const string S_TORVODEX_ONVISION_CMD_PL_EXPAND_ELEMENT_BY_NAME = "PickListExpandElementByName";
        private const string S_TORVODEX_ONVISION_CMD_PL_COLLAPSE_ELEMENT_BY_NAME = "PickListCollapseElementByName";
        private const string S_TORVODEX_ONVISION_CMD_PL_SELECT_ELEMENT_BY_NAME = "PickListSelectElementByName";
        private const string S_TORVODEX_ONVISION_CMD_PL_UNSELECT_ELEMENT_BY_NAME = "PickListDeSelectElementByName";
        private const string S_TORVODEX_ONVISION_CMD_PL_SELECT_ALL = "PickListSelectAll";
        private const string S_TORVODEX_ONVISION_CMD_PL_UNSELECT_ALL = "PickListDeSelectAll";
        private const string S_TORVODEX_ONVISION_CMD_PL_SORT = "PickListSort";
        private const string S_TORVODEX_ONVISION_CMD_PL_SEARCH = "PickListSearch";
        private const string S_TORVODEX_ONVISION_CMD_PL_SET_PICKED_ELEMENTS = "PickListSetPickedElementsInToList";
        private const string S_TORVODEX_ONVISION_CMD_PL_CANCEL = "PickListCancel";
        private const string S_TORVODEX_ONVISION_CMD_REGINALSETTINGS = "RegionalSettings";
        #endregion Command names (these must match on the backend side)
        // ende constants for providing commands

        public const string Const_WorkingFolder				= "temp";
        /// <summary>
        /// GetInstanceIdForDirectLink falls back to this value whenever a request gives no
        /// InstanceId or one that is not a whole number.
        /// </summary>
        private const string _DEFAULT_INSTANCE_ID			= "1";

        /// <summary>
        /// Forms the prefix of every generated file name: report HTML, PDF paths, export files and
        /// the expand page. Two connectors that share a session ID therefore write into the same
        /// name space.
        /// </summary>
        private string m_SessionID = null;
        /// <summary>
        /// Reset to the literal "Still unknown" on construction and logout. SetConnectionData and
        /// IsAlreadyLoggedOut treat that literal as meaning no repository is chosen.
        /// </summary>
        private string m_Repository = null;     // the repository returned to the client
        private string m_User = null;           // the user -> will be sent to the backend
        private string m_DisplayUser = null;    // the user name for display
        /// <summary>
        /// Set only by SetProperties, and only when NT authentication is off.
        /// IsUserLoggedInWhileDirectLink compares it with the loginPassword request value.
        /// </summary>
        private string m_Password = null;
        /// <summary>
        /// Becomes true only inside GetRepositorySettings after the settings command succeeds. It
        /// is set to false in the constructor and in the finally block of LogoutForLastInstance.
        /// </summary>
        private bool m_UserLoginState;
        /// <summary>
        /// Zero after construction and after logout. setDefaultValues and setDefaultValuesSpecial
        /// post-increment it, so the first job_number node written gets "0" and the next one "1".
        /// </summary>
        private int m_Job_Number;

        /// <summary>
        /// Set to true by makeContextUrl only after the context command passes
        /// HandleExecuteCommandResult. keepSessionCommand sends a keep-alive only while it is true,
        /// and logout clears it again.
        /// </summary>
        public bool isExeStarted = false;

        private const string c_strUnknown = "Unknown";
        private const string c_strBasic = "Basic";
        private const string c_strDecisionWare = "DecisionWare";
        private const string c_strWindows = "Windows";
        private const string c_strKerberos = "Kerberos";
        private const string c_strHttp = "Http";

        // client settings
        private string sDecimal = null;
        /// <summary>
        /// SetProperties fills these client-format fields. SetUserRegionalSettings passes them, in
        /// declaration order, to RegionalSettingsCommand, so SetProperties must run before it.
        /// </summary>
        private string sDate = null;
        private string sTime = null;
        private string sList = null;
        private string sThousand = null;
        private string sShortDate = null;
        private string sLanguage = null;
        private string sCurrency = null;
        /// <summary>
        /// SetProperties overwrites these with fixed values (true, 3, false and 0), whatever the
        /// request sent.
        /// </summary>
        private bool bLzero = false;
        private int iDigits = 0;
        private int iCurrency = 0;
        private int iTime = 0;
        private bool bTLzero = false;
        private int iMeasure = 0;
        /// <summary>
        /// Time shift sent by the client. It is parsed with '.' as the decimal separator, and it
        /// becomes 0 when missing or unparsable.
        /// </summary>
        private double dTimeshift = 0;

        #region Controlling the Tree from Client and the start report....

        /// <summary>
        /// Filled by setStartUpValues from the start_report node and cut to its last 36 characters.
        /// Null or empty means that loadStartReport has nothing to load.
        /// </summary>
        private string m_StartReport = "";

        #endregion Controlling the Tree from Client and the start report....

        /// <summary>
        /// These static fields are shared by every connector in the application. Each constructor
        /// overwrites them from its own request's server variables, so all instances see the values
        /// of the most recent construction.
        /// </summary>
        private static string m_RealPath;
        private static string m_WorkingFolderPath = "";
        private static string m_WebUrl;	// path to web application, e.g. /onVision
        /// <summary>
        /// Changed only under s_refSessionCountLock through IncrementSessionCount and
        /// DecrementSessionCount, so concurrent logins do not lose updates.
        /// </summary>
        private static int m_SessionCount = 0;
        private static object s_refSessionCountLock = new object();

        /// <summary>
        /// getBrowserType sets this only after it parses a non-empty user agent. With an empty
        /// agent the flag stays false, and BrowserType parses again on the next call.
        /// </summary>
        private bool m_browserTypeInitialized = false;
        private string m_BrowserType;

        /// <summary>
        /// Used only as a scratch document inside setStartUpValues, and set back to null
        /// afterwards. loadRepositoryTree clears it as well.
        /// </summary>
        private XmlDocument m_Xml_CurrentResult = null;
        /// <summary>
        /// HandleExecuteCommandResult replaces this whenever a successful command reports a report
        /// GUID. loadPDF falls back to it when no GUID is given.
        /// </summary>
        private string m_CurrentReportGUID;
        private string m_CurrentReportFileName;
        /// <summary>
        /// Taken from the request identity in the constructor. When it is true, names entered in a
        /// login form or sent in a link never overwrite m_User.
        /// </summary>
        private bool m_UseNTAuthentication;

        private string m_ProjectName;
        private string m_ReportCatalogName;
        private string m_LastErrorText;
        /// <summary>
        /// Comes from SetProperties or from SetConnectionData. GetDatabasesCommand and
        /// GetFailedConnectionsCommand receive it.
        /// </summary>
        private string m_AuthenticationSystemGuid;
        /// <summary>
        /// Set by SetCosData to the provider name. IsUserLoggedInWhileDirectLink compares a link's
        /// loginAuthSys value with it, ignoring case.
        /// </summary>
        private string m_AuthenticationSystemName;
        /// <summary>
        /// Looked up from the application-wide settings collection in GetRepositorySettings.
        /// SetUserRegionalSettings reads UseClientRegionalSettings from it, so it must be set
        /// before that call.
        /// </summary>
        private RepositorySettings m_refRepositorySettings;

        #region selected dictionary language in client
        /// <summary>
        /// The constructor stores the language argument here in upper case. A null argument throws
        /// inside the constructor, which logs the exception and rethrows it.
        /// </summary>
        private string m_selectedLanguage;
        public string selectedLanguage
        {
            get
            {
                return m_selectedLanguage;
            }
        }
        #endregion

        /// <summary>
        /// Holds the same upper-cased language string as m_selectedLanguage.
        /// </summary>
        private string m_Culture;
        public string Culture
        {
            get
            {
                return m_Culture;
            }
        }

        internal System.Globalization.CultureInfo ReportLanguage { get; set; }

        /// <summary>
        /// Starts as true. setStartUpValues overwrites it when the backend returns a non-empty
        /// show_tree node, and logout sets it back to true.
        /// </summary>
        public bool showTree;

        #region public Properties
        /// <summary>
        /// Counts logins that reached the success path or the cannot-connect-to-database path of
        /// doLogin, less the calls to DecrementSessionCount. The value is shared by all sessions.
        /// </summary>
        public static int SessionCount
        {
            get
            {
                return m_SessionCount;
            }
        }

        public string CurrentReportGUID
        {
            get
            {
                return m_CurrentReportGUID;
            }
            set
            {
                m_CurrentReportGUID = value;
            }
        }

        /// <summary>
        /// Callers set this to null before running a command and set it to the new name only after
        /// the file is written. A failed command or write therefore leaves it null rather than
        /// pointing at an older page.
        /// </summary>
        public string CurrentReportFileName
        {
            get
            {
                return m_CurrentReportFileName;
            }
            internal set
            {
                m_CurrentReportFileName = value;
            }
        }

        public string User
        {
            get
            {
                return m_User;
            }
            set
            {
                m_User = value;
            }
        }

        /// <summary>
        /// Static value: the physical application path with forward slashes, followed by "temp". It
        /// holds no trailing separator, so callers add one themselves.
        /// </summary>
        public string WorkingFolderPath
        {
            get
            {
                return m_WorkingFolderPath;
            }
        }

        public string DisplayUser
        {
            get
            {
                return m_DisplayUser;
            }
            set
            {
                m_DisplayUser = value;
            }
        }

        public string SessionID
        {
            get
            {
                return m_SessionID;
            }
            set
            {
                m_SessionID = value;
            }
        }

        public string Repository
        {
            get
            {
                return m_Repository;
            }
        }

        public bool useNTAuthentication
        {
            get
            {
                return m_UseNTAuthentication;
            }
        }

        public bool isUserLogedIn
        {
            get
            {
                return m_UserLoginState;
            }
            set
            {
                m_UserLoginState = value;
            }
        }

        public string RealPath
        {
            get
            {
                return m_RealPath;
            }
        }

        public string WebPath
        {
            get
            {
                return m_WebUrl;
            }
        }

        public string ReportCatalogName
        {
            get
            {
                return m_ReportCatalogName;
            }
            set
            {
                m_ReportCatalogName = value;
            }
        }

        public string ProjectName
        {
            get
            {
                return m_ProjectName;
            }
            set
            {
                m_ProjectName = value;
            }
        }

        public string LastErrorText
        {
            get
            {
                return m_LastErrorText;
            }
        }

        public string AuthenticationSystemGuid
        {
            get
            {
                return m_AuthenticationSystemGuid;
            }
        }

        public RepositorySettings RepositorySettings
        {
            get
            {
                return m_refRepositorySettings;
            }
            set
            {
                m_refRepositorySettings = value;
            }
        }

        public string StartReport
        {
            get
            {
                return m_StartReport;
            }
        }

        /// <summary>
        /// Returns the text after the last backslash of StartReport, for example "Folder\\Report1"
        /// becomes "Report1". Text without a backslash, and null or empty values, come back
        /// unchanged.
        /// </summary>
        public string StartReportWithOutPath
        {
            get
            {
                string startReport = StartReport;
                if (!string.IsNullOrEmpty(startReport))
                {
                    int pos = startReport.LastIndexOf("\\");
                    if (pos >= 0)
                    {
                        startReport = startReport.Substring(pos + 1);
                    }
                }
                return startReport;
            }
        }
        #endregion

        /// <summary>
        /// Returns the cached browser tag, parsing the user agent only while no earlier parse has
        /// succeeded. The constructor has already parsed it once.
        /// </summary>
        public string BrowserType(NameValueCollection serverVariables)
        {
            if (!m_browserTypeInitialized)
            {
                m_BrowserType = getBrowserType(serverVariables);
            }
            return m_BrowserType;
        }

        /// <summary>
        /// Real path is computed before the working folder because the folder is built from it.
        /// SetUseNTAuthentication runs after m_User is set to null and leaves it as an empty
        /// string. Any failure is logged and rethrown.
        /// </summary>
        public TORVODEXConnector(string sessionID, NameValueCollection serverVariables, string currentLanguage)
        {
            try
            {
                m_SessionID = sessionID;
                m_Repository = "Still unknown";
                m_User = null;
                m_Password = null;
                m_Job_Number = 0;
                // These static assignments affect every connector, not just this one; see the
                // static field declarations.
                m_RealPath = getRealPath(serverVariables);
                m_WorkingFolderPath = m_RealPath + Const_WorkingFolder;

                m_BrowserType = getBrowserType(serverVariables);
                m_WebUrl = getWebPath(serverVariables);

                m_StartReport = null;
                m_CurrentReportGUID = null;
                m_CurrentReportFileName = null;
                showTree = true;

                isUserLogedIn = false;
                // Reads HttpContext.Current.User, so the constructor throws outside a request. It
                // also sets m_User and m_DisplayUser to empty strings.
                SetUseNTAuthentication();

                // when given as parameter of the Constructor
                //(-> because of center Language Control .../dictionaries/LanguageSelect.htm)
                // the same language (culture) as in client will now be loaded
                m_selectedLanguage = currentLanguage.ToUpper();
                // "Still unknown" is the sentinel that LogoutForLastInstance restores and
                // IsAlreadyLoggedOut and SetConnectionData compare against. A different text here
                // would make a fresh connector look logged in.
                m_ReportCatalogName = "Still unknown";
                m_ProjectName = "Still unknown";

                m_LastErrorText = String.Empty;

                m_AuthenticationSystemGuid = "Still unkown";

                // Culture mirrors the upper-cased language chosen on the client.
                m_Culture = m_selectedLanguage;
                isExeStarted = false;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }
        /// <summary>
        /// Leaves every instance field at its default (null strings, false, zero) and does not
        /// touch the shared static paths, so login members that read them see whatever an earlier
        /// constructor stored.
        /// </summary>
        public TORVODEXConnector()
        {
        }

        #region Creation of user context
        /// <summary>
        /// Exposes the private default instance ID so that callers outside the class use the same
        /// fallback as the direct-link code.
        /// </summary>
        public static string DEFAULT_INSTANCE_ID
        {
            get
            {
                return _DEFAULT_INSTANCE_ID;
            }
        }

        /// <summary>
        /// A null login name throws before any state changes. Without NT authentication the name
        /// becomes m_User. The context command then runs with the web URL, real path, browser tag,
        /// session timeout and resource culture LCID. isExeStarted turns true only if
        /// HandleExecuteCommandResult does not throw.
        /// </summary>
        public void makeContextUrl(string loginName, string LoginTimeout, string InstanceId)
        {
            try
            {
                if (loginName == null)
                    throw new TORVODEXException();

                // if user use NT Authentication, the user-name will be retrieved during
                // the Unmanaged Context step
                if (!m_UseNTAuthentication)
                {
                    m_User = loginName;
                }

                Torvodex.onVision.WebServices.Commands.ContextDataCommand c = new Torvodex.onVision.WebServices.Commands.ContextDataCommand(m_WebUrl, m_RealPath, m_BrowserType, System.Web.HttpContext.Current.Session.Timeout, Resources.Strings.Culture.LCID);

                c.Execute();
                HandleExecuteCommandResult(c);
                isExeStarted = true;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }
        #endregion

        #region LogIN

        /// <summary>
        /// Stores repository, project and catalog names first, so they stay set even when the login
        /// fails. It then logs in with the COS ticket, counts the session, reads start report and
        /// tree flag from the result, and loads repository settings, which marks the user as logged
        /// in.
        /// </summary>
        public void doLogin(string loginRepository, string loginProjectName, string loginProjectGUID,
            string loginReportCatalogName, string loginReportCatalogGUID, string InstanceID, COSWrapper objCOS)
        {
            m_Repository = loginRepository;
            m_ProjectName = loginProjectName;
            m_ReportCatalogName = loginReportCatalogName;


            Torvodex.onVision.WebServices.Commands.LoginWithTicketCommand c = new Torvodex.onVision.WebServices.Commands.LoginWithTicketCommand(objCOS.Ticket, loginProjectGUID, loginReportCatalogGUID);

            m_LastErrorText = string.Empty;
            string XmlCommandResult = string.Empty;
            object result = null;
            try
            {
                c.Execute(out XmlCommandResult, out result);
                HandleExecuteCommandResult(c);
                IncrementSessionCount();
            }
            catch (LoginCannotConnectToDBException ex)
            {
                IncrementSessionCount();
                setStartUpValues(XmlCommandResult);
                GetRepositorySettings(loginRepository, loginProjectName, loginReportCatalogName);

                throw ex;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                m_LastErrorText = ex.getUserMessage();
                ex.showChangeAliasPasswords = true;
                throw new TORVODEXException(ex, true);
            }

            setStartUpValues(XmlCommandResult);

            GetRepositorySettings(loginRepository, loginProjectName, loginReportCatalogName);
        }

        /// <summary>
        /// Runs the settings command and, on success, takes the settings for the key
        /// "repository/project/catalog" from the application-level collection. For example "R1",
        /// "Sales" and "Main" give "R1/Sales/Main". A failed command stores the backend error text
        /// and throws.
        /// </summary>
        public void GetRepositorySettings(string loginRepository, string loginProjectName, string loginReportCatalogName)
        {
            RepositorySettingsCollection repositorySettingsCollection = System.Web.HttpContext.Current.Application["RepositorySettingsCollection"] as RepositorySettingsCollection;

            string XmlResult = String.Empty;

            var command = new Torvodex.onVision.WebServices.Commands.RepositorySettingsCommand(System.Web.HttpContext.Current.Session.Timeout);
            Torvodex.onVision.WebServices.Commands.CommandStatus result = command.Execute(out XmlResult);
            if (Torvodex.onVision.WebServices.Commands.CommandStatus.Success == result)
            {
                string key = loginRepository + "/" + loginProjectName + "/" + loginReportCatalogName;

                m_refRepositorySettings = repositorySettingsCollection.GetRepositorySettings(key, XmlResult);
                isUserLogedIn = true;
            }
            else
            {
                m_LastErrorText = command.ErrorDescription;
                throw new TORVODEXException(m_LastErrorText);
            }
        }

        /// <summary>
        /// Sends the client number and date formats to the backend only when the repository
        /// settings ask for client regional settings. It needs RepositorySettings and the fields
        /// filled by SetProperties. Backend errors come back wrapped in a new TORVODEXException.
        /// </summary>
        public void SetUserRegionalSettings(string InstanceId)
        {
            if (this.RepositorySettings.UseClientRegionalSettings)
            {
                Torvodex.onVision.WebServices.Commands.RegionalSettingsCommand rsCmd = new Torvodex.onVision.WebServices.Commands.RegionalSettingsCommand(sDecimal, sDate, sTime, sList,
                    sThousand, sShortDate, sLanguage, sCurrency, bLzero, iDigits, iCurrency, iTime, bTLzero, iMeasure, dTimeshift);

                try
                {
                    rsCmd.Execute();
                    HandleExecuteCommandResult(rsCmd);
                }
                catch (TORVODEXException ex)
                {
                    throw new TORVODEXException(ex, true);
                }
            }
        }

        /// <summary>
        /// Without NT authentication the given credentials replace the stored ones. Separators come
        /// from the hNumber and hArray samples, falling back to CIsess when parsing throws. Date,
        /// time, currency and digit settings always come from CIsess, and the remaining flags are
        /// fixed.
        /// </summary>
        public void SetProperties(string loginName, string loginPassword, string loginAuthSysGuid,
            string hNumber, string hDate, string hCurrency, string hArray, string hTimeshift, System.Globalization.CultureInfo CIsess)
        {
            if (!m_UseNTAuthentication)
            {
                m_User = loginName;
                m_Password = loginPassword;
            }
            m_AuthenticationSystemGuid = loginAuthSysGuid;

            // try get properties from HTTP query

            try
            {
                // The decimal separator is the character right after the first '4' in the number
                // sample. For "1.234,5" that is ","; for "1234.5" it is ".". With no '4', IndexOf
                // gives -1 and the first character is taken. A '4' in the last position or a null
                // sample throws and falls back to the culture.
                sDecimal = hNumber.Substring(hNumber.IndexOf("4") + 1, 1);
            }
            catch
            {
                sDecimal = CIsess.NumberFormat.NumberDecimalSeparator;
            }

            try
            {
                // The thousands separator is the character after the first '1'. For "1.234,5" it
                // is ".". For "1234.5" it is "2", which the next check turns into an empty
                // separator.
                sThousand = hNumber.Substring(hNumber.IndexOf("1") + 1, 1);
            }
            catch
            {
                sThousand = CIsess.NumberFormat.NumberGroupSeparator;
            }
            if (sThousand == "2")
            {
                sThousand = "";
            }

            try
            {
                // The list separator is the second character of the array sample, for example ","
                // for "1,2". A shorter or null sample falls back to the culture's ListSeparator.
                sList = hArray.Substring(1, 1);
            }
            catch
            {
                sList = CIsess.TextInfo.ListSeparator;
            }

            try
            {
                // Failures in this block are swallowed, so any field not yet assigned keeps the
                // value it had before the call.
                sDate = CIsess.DateTimeFormat.DateSeparator;
                sTime = CIsess.DateTimeFormat.TimeSeparator;
                sShortDate = CIsess.DateTimeFormat.ShortDatePattern;
                sLanguage = CIsess.ThreeLetterISOLanguageName;
                sCurrency = CIsess.NumberFormat.CurrencySymbol;
                iDigits = CIsess.NumberFormat.NumberDecimalDigits;
                iCurrency = CIsess.NumberFormat.CurrencyPositivePattern;
            }
            catch (Exception)
            {
            }

            try
            {
                // Parsing uses a fixed '.' decimal separator, so "-1.5" gives -1.5 whatever the
                // server culture. A null string converts to 0, and text that does not parse also
                // leaves 0.
                System.Globalization.NumberFormatInfo NumberFormat = new System.Globalization.NumberFormatInfo();
                NumberFormat.NumberDecimalSeparator = ".";
                dTimeshift = Convert.ToDouble(hTimeshift, NumberFormat);
            }
            catch
            {
                dTimeshift = 0;
            }

            // separators for databases
            bLzero = true;
            iTime = 3;
            bTLzero = false;
            iMeasure = 0;
        }
        /// <summary>
        /// Builds credentials through the service locator's factory and copies the login choice
        /// into the session variables. It then finds the catalog whose ID equals CatalogGuid among
        /// the project's catalogs to copy its schedule-administration flag. If CatalogGuid is not a
        /// GUID or no catalog matches, the flag stays false.
        /// </summary>
        public void SetLoginSessionVariables(string UserName, string Password, string Repository, Guid ProviderGuid, string ProjectName, string ProjectGuid, string CatalogName, string CatalogGuid)
        {
            var credentialsFactory = Torvodex.onVision.WebServices.Services.ServiceLocator.Instance.GetService<Torvodex.onVision.WebServices.Services.Credentials.ICredentialsFactory>();
            TORVODEXSessionVariables.Instance.Credentials = credentialsFactory.CreateCredentials(ProviderGuid, UserName, Password);
            TORVODEXSessionVariables.Instance.LoginRepository = Repository;
            TORVODEXSessionVariables.Instance.LoginProviderGUID = ProviderGuid.ToString();
            TORVODEXSessionVariables.Instance.LoginProjectName = ProjectName;
            TORVODEXSessionVariables.Instance.LoginProjectGUID = ProjectGuid;
            TORVODEXSessionVariables.Instance.LoginReportCatalogName = CatalogName;
            TORVODEXSessionVariables.Instance.LoginReportCatalogGUID = CatalogGuid;

            bool loginCatalogCanAdminSchedules = false;
            // This lookup sits outside the try block, so its failures reach the caller. It needs
            // CurrentCOSWrapper to be set in the session.
            var reportCatalogs = TORVODEXSessionVariables.Instance.CurrentCOSWrapper.getCosReportCatalogsByProjectGuid(ProjectName, ProjectGuid);
            Guid? catalogGuid = null;
            try
            {
                catalogGuid = Guid.Parse(CatalogGuid);
                foreach (var catalog in reportCatalogs)
                {
                    if (catalog.ID == catalogGuid)
                    {
                        loginCatalogCanAdminSchedules = catalog.CanAdministerSchedules;
                        break;
                    }
                }
            }
            catch (Exception)
            {
            }
            TORVODEXSessionVariables.Instance.LoginReportCatalogCanAdministerScheduledTasks = loginCatalogCanAdminSchedules;
        }

        /// <summary>
        /// An authenticated request identity means the web server has already identified the user,
        /// so the names are not taken from a form. Both name fields are cleared in either case.
        /// </summary>
        private void SetUseNTAuthentication()
        {
            // indicates whether user was authentified or not
            m_UseNTAuthentication = System.Web.HttpContext.Current.User.Identity.IsAuthenticated;
            m_User = string.Empty;
            m_DisplayUser = string.Empty;
        }

        #endregion LogIN

        #region Keys from COS

        /// <summary>
        /// Takes repository names from the custom list in the settings when
        /// LoadRepositoryListFromXML is on, otherwise from the COS registrations. Only XmlException
        /// is converted to TORVODEXException; other failures pass through.
        /// </summary>
        public ArrayList getRepositoryNames(COSWrapper objCOS)
        {
            ArrayList returnArray = new ArrayList();

            try
            {
                if (WebServicesEnvironment.Singleton.WSSettings.LoadRepositoryListFromXML)
                {
                    foreach (string strRepository in WebServicesEnvironment.Singleton.WSSettings.CustomRepositoryList)
                    {
                        returnArray.Add(strRepository);
                    }
                }
                else
                {
                    returnArray = GetRepositories(objCOS);
                }
            }
            catch (System.Xml.XmlException ex)
            {
                Log.WriteDebug(ex);
                throw new TORVODEXException(ex.ToString());
            }

            return returnArray;
        }

        /// <summary>
        /// Returns the configured common object store name. Only XmlException is converted to
        /// TORVODEXException.
        /// </summary>
        public string getRepository()
        {
            string strRepository = "";
            try
            {
                strRepository = WebServicesEnvironment.Singleton.WSSettings.CommonObjectStoreName;
            }
            catch (System.Xml.XmlException ex)
            {
                Log.WriteDebug(ex);
                throw new TORVODEXException(ex.ToString());
            }

            return strRepository;
        }
        #endregion Keys from COS

        #region Work with Reports and WriteBack

        /// <summary>
        /// Returns null when there is no start report. A load failure clears m_StartReport, so the
        /// next call returns null instead of failing again. A plain TORVODEXException instead
        /// triggers LogOut("") and is rethrown with the reload button flag set.
        /// </summary>
        public string loadStartReport(string InstanceId)
        {
            if (m_StartReport != null && m_StartReport.Length > 0)
            {
                try
                {
                    return loadReport(string.Empty, m_StartReport, InstanceId);
                }
                catch (CannotLoadReportException ex)
                {
                    Log.WriteDebug(ex);
                    this.m_StartReport = string.Empty;
                    throw new CannotLoadStartReportException();
                }
                catch (GeneralExecuteCommandException ex)
                {
                    Log.WriteDebug(ex);
                    this.m_StartReport = string.Empty;
                    throw new CannotLoadStartReportException();
                }
                catch (TORVODEXException ex)
                {
                    Log.WriteDebug(ex);
                    this.LogOut("");
                    ex.showReloadButton = true;
                    throw ex;
                }
                catch (Exception ex)
                {
                    Log.WriteDebug(ex);
                    this.m_StartReport = string.Empty;
                    throw new CannotLoadStartReportException();
                }
            }
            return null;
        }

        /// <summary>
        /// Returns its argument unchanged.
        /// </summary>
        private string mapUniqueNameToGUID(string uniqueName)
        {
            return uniqueName;
        }

        /// <summary>
        /// Loads the report tree held in the session variables and drops the scratch XML document.
        /// </summary>
        public void loadRepositoryTree(string InstanceId)
        {
            try
            {
                TORVODEXSessionVariables.Instance.LodReportTree.Load();
                m_Xml_CurrentResult = null;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Clears the cell-refresh and save-dialog write-back flags, runs the load command, writes
        /// the returned HTML into a new file and returns that file's name. CurrentReportFileName is
        /// null while the command runs and is set only after a successful write. A failed write
        /// becomes CannotLoadReportException carrying ReportGuid.
        /// </summary>
        public string loadReport(string ReportGuid, string ReportUniqueName, string InstanceId)
        {
            try
            {
                string html_filename = string.Empty;

                // refresh cell execution
                TORVODEXSessionVariables.Instance.CellRefreshExecuted = false;
                TORVODEXSessionVariables.Instance.WriteBackBySaveDialogExecuted = false;

                Torvodex.onVision.WebServices.Commands.LoadReportCommand cmd = new Torvodex.onVision.WebServices.Commands.LoadReportCommand(ReportGuid, ReportUniqueName);
                cmd.InstanceId = InstanceId;

                CurrentReportFileName = null;

                // Report Template File (from backend server)
                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);

                HandleExecuteCommandResult(cmd);

                try
                {
                    html_filename = this.WriteHtmlIntoFile(XmlCommandResult, InstanceId);
                    CurrentReportFileName = html_filename;
                }
                catch (Exception ex)
                {
                    Log.WriteDebug(ex);
                    throw new CannotLoadReportException(ReportGuid);
                }
                return html_filename;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Same flow as loadReport for a render request with last cell and direction.
        /// CurrentReportFileName is cleared after the command returns and before its status is
        /// checked, so an error result also leaves it null.
        /// </summary>
        public string RenderReport(string RenderInfo, bool IsIWB, string LastCell, string Direction, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.RenderReportCommand cmd = new Torvodex.onVision.WebServices.Commands.RenderReportCommand(RenderInfo, LastCell, Direction);
                cmd.InstanceId = InstanceId;

                string html_filename = string.Empty;
                string XmlCommandResult = string.Empty;

                cmd.Execute(out XmlCommandResult);
                CurrentReportFileName = null;
                HandleExecuteCommandResult(cmd);
                try
                {
                    html_filename = WriteHtmlIntoFile(XmlCommandResult, InstanceId);
                    CurrentReportFileName = html_filename;
                }
                catch (Exception ex)
                {
                    Log.WriteDebug(ex);
                    throw new CannotLoadReportException(html_filename);
                }
                return html_filename;
            }
            catch (GeneralExecuteCommandException ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Returns the raw XML of the render command instead of writing a file, and leaves
        /// CurrentReportFileName unchanged.
        /// </summary>
        public string RenderRefreshedCells(string RenderInfo, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.RenderReportCommand cmd = new Torvodex.onVision.WebServices.Commands.RenderReportCommand(RenderInfo);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;

                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return XmlCommandResult;
            }
            catch (GeneralExecuteCommandException ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Asks the backend for the business databases of the current provider, user, project and
        /// catalog, and deserializes the raw command result into DataSources. Backend errors become
        /// CannotGetBusinessDatabasesException with the user message, and other failures carry
        /// their Message.
        /// </summary>
        public WSDataProvider.DataSources GetBusinessDatabases(string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.GetDatabasesCommand cmd = new Torvodex.onVision.WebServices.Commands.GetDatabasesCommand(m_AuthenticationSystemGuid, getUserName(), m_ProjectName, m_ReportCatalogName);
                XmlDocument oXml = new XmlDocument();

                string XmlCommandResult = string.Empty;
                object result = null;
                cmd.Execute(out XmlCommandResult, out result);
                string XmlResult = HandleExecuteCommandResult(cmd);

                if (XmlResult.Length == 0)
                {
                    XmlResult = "<nodata/>";
                }

                return WSDataProvider.XmlObject.Load<WSDataProvider.DataSources>(XmlCommandResult);
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotGetBusinessDatabasesException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotGetBusinessDatabasesException(ex.Message);
            }
        }

        /// <summary>
        /// Same flow as GetBusinessDatabases for the connections that failed, with
        /// CannotGetFailedDatabasesException as the error type.
        /// </summary>
        public WSDataProvider.DataSources GetFailedConnections(string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.GetFailedConnectionsCommand cmd = new Torvodex.onVision.WebServices.Commands.GetFailedConnectionsCommand(m_AuthenticationSystemGuid, getUserName(), m_ProjectName, m_ReportCatalogName);
                string XmlCommandResult = string.Empty;

                cmd.Execute(out XmlCommandResult);
                string XmlResult = HandleExecuteCommandResult(cmd);

                if (XmlResult.Length == 0)
                {
                    XmlResult = "<nodata/>";
                }

                return WSDataProvider.XmlObject.Load<WSDataProvider.DataSources>(XmlCommandResult);
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotGetFailedDatabasesException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotGetFailedDatabasesException(ex.Message);
            }
        }

        /// <summary>
        /// Sends the old, new and confirmed passwords with the current project and catalog.
        /// Checking the passwords is left to the backend, whose errors come back as
        /// CannotChangePasswordException.
        /// </summary>
        public void changePassword(string OldPassword, string NewPassword, string ConfirmedPassword, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.ChangePasswordCommand cmd = new Torvodex.onVision.WebServices.Commands.ChangePasswordCommand(m_ProjectName, m_ReportCatalogName, OldPassword, NewPassword, ConfirmedPassword);

                cmd.Execute();
                HandleExecuteCommandResult(cmd);
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotChangePasswordException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotChangePasswordException(ex.Message);
            }
        }

        /// <summary>
        /// Sends the edited data sources for the current project and catalog. Failures come back as
        /// CannotChangeBusinessDatabasePasswordsException.
        /// </summary>
        public void SetDatabases(WSDataProvider.DataSources dataSources, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.SetDatabasesCommand cmd = new Torvodex.onVision.WebServices.Commands.SetDatabasesCommand(m_ProjectName, m_ReportCatalogName, dataSources);

                cmd.Execute();
                HandleExecuteCommandResult(cmd);
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotChangeBusinessDatabasePasswordsException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotChangeBusinessDatabasePasswordsException(ex.Message);
            }
        }

        /// <summary>
        /// Only the exact, case-sensitive caller value "POV" selects the POV tree command; any
        /// other value uses the list-view tree command. close=true sends "close", otherwise "open".
        /// The raw XML of the result is returned.
        /// </summary>
        public string expandCollapseNode(String caller, bool close, string ListViewName, string ElementNumber, string InstanceId)
        {
            try
            {
                string html_filename = string.Empty;
                string XmlCommandResult = string.Empty;
                object result = null;

                Torvodex.onVision.WebServices.Commands.InstanceDependantCommand cmd = null;
                if (caller == "POV")
                {
                    cmd = new Torvodex.onVision.WebServices.Commands.ActInfoPovTreeCommand(ListViewName, ElementNumber, close ? "close" : "open");
                }
                else
                {
                    cmd = new Torvodex.onVision.WebServices.Commands.ActInfoLvTreeCommand(ListViewName, ElementNumber, close ? "close" : "open");
                }
                cmd.InstanceId = InstanceId;

                cmd.Execute(out XmlCommandResult, out result);
                HandleExecuteCommandResult(cmd);
                return XmlCommandResult;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotExpandCollapseNodeException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotExpandCollapseNodeException(ex.Message);
            }
        }

        /// <summary>
        /// If a second login was avoided and the instance ID is null, only that flag is reset. With
        /// more than one valid instance and a non-empty ID, only that instance is closed and the
        /// session stays logged in. Every other case goes to LogoutForLastInstance, which ends the
        /// whole backend session.
        /// </summary>
        public void LogOut(string InstanceId)
        {
            if (TORVODEXSessionVariables.Instance.SecondLoginAvoided && InstanceId == null)
            {
                TORVODEXSessionVariables.Instance.SecondLoginAvoided = false;
                return;
            }
            else
            {
                ArrayList InstanceArray = TORVODEXSessionVariables.Instance.validInstances;

                if (InstanceArray.Count > 1 && (!string.IsNullOrEmpty(InstanceId)))
                {
                    for (int i = 0; i < InstanceArray.Count; i++)
                    {
                        // Removing the matched item and leaving the loop at once means the list is
                        // never walked again after it changes. An ID that is not in the list
                        // closes nothing.
                        if (InstanceArray[i].Equals(InstanceId))
                        {
                            InstanceArray.Remove(InstanceId);
                            new Torvodex.onVision.WebServices.Commands.CloseInstanceCommand()
                            {
                                InstanceId = InstanceId
                            }.Execute();
                            break;
                        }
                    }
                }
                else
                {
                    LogoutForLastInstance(InstanceArray, InstanceId);
                    return;
                }
            }
        }

        /// <summary>
        /// Clears the report tree, then returns early when the connector already holds only reset
        /// values. Otherwise it resets the login fields, closes every listed instance, removes the
        /// Windows identity from the session and ends the wrapper session. The finally block resets
        /// report state and empties the instance list even when closing fails.
        /// </summary>
        private void LogoutForLastInstance(ArrayList InstanceArray, string CurrentInstanceId)
        {

            TORVODEXSessionVariables.Instance.LodReportTree.Clear();

            if (this.IsAlreadyLoggedOut())
            {
                return;
            }

            // When exactly one instance is listed, a non-null ID that differs from it, including
            // an empty string, returns here and nothing is reset.
            if (InstanceArray.Count == 1 && CurrentInstanceId != null && !InstanceArray[0].Equals(CurrentInstanceId))
            {
                return;
            }

            m_Repository = "Still unknown";

            // Under NT authentication the user name comes from the request identity, so it is kept
            // for the next login.
            if (!m_UseNTAuthentication)
            {
                m_User = null;
            }

            m_Job_Number = 0;
            m_StartReport = null;
            showTree = true;

            try
            {
                for (int i = 0; i < InstanceArray.Count; i++)
                {
                    Torvodex.onVision.WebServices.Commands.CloseInstanceCommand c = new Torvodex.onVision.WebServices.Commands.CloseInstanceCommand();
                    c.InstanceId = (string)InstanceArray[i];
                    c.Execute();
                    Torvodex.onVision.WebServices.Commands.CommandStatus status = c.Status;
                    InstanceArray.Remove(i);
                }

                // Both objects come from session state. Without a wrapper in the session the call
                // on mow throws, and the catch turns that into LogoutFailedException.
                MISOVWEBWrapper mow = System.Web.HttpContext.Current.Session["MISOVWEBWrapper"] as MISOVWEBWrapper;
                System.Security.Principal.WindowsIdentity wi = System.Web.HttpContext.Current.Session["WindowsIdentity"] as System.Security.Principal.WindowsIdentity;
                System.Web.HttpContext.Current.Session["WindowsIdentity"] = null;
                TORVODEXSessionVariables.Instance.Credentials = null;
                mow.EndMISOVWEB(System.Web.HttpContext.Current.Session.SessionID, wi);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new LogoutFailedException(ex.ToString());
            }
            finally
            {
                this.isUserLogedIn = false;
                m_CurrentReportGUID = null;
                CurrentReportFileName = null;
                m_ReportCatalogName = "Still unknown";
                m_ProjectName = "Still unknown";
                isExeStarted = false;
                InstanceArray.Clear();
            }
        }

        /// <summary>
        /// True only when every login and report field still holds its reset value. Repository,
        /// project and catalog are compared with "Still unknown" ignoring case. Without NT
        /// authentication m_User must be null, but the constructor leaves it as an empty string, so
        /// a freshly built connector does not count as logged out here.
        /// </summary>
        private bool IsAlreadyLoggedOut()
        {
            if (!this.m_UseNTAuthentication && this.m_User != null)
            {
                return false;
            }
            if (this.m_StartReport != null)
            {
                return false;
            }
            if (this.m_CurrentReportGUID != null)
            {
                return false;
            }
            if (this.CurrentReportFileName != null)
            {
                return false;
            }
            if (String.Compare(this.m_Repository, "Still unknown", true) != 0)
            {
                return false;
            }
            if (String.Compare(this.m_ProjectName, "Still unknown", true) != 0)
            {
                return false;
            }
            if (String.Compare(this.m_ReportCatalogName, "Still unknown", true) != 0)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns the display user under NT authentication and an empty string otherwise.
        /// </summary>
        public string getNTUserName()
        {
            return this.getUserName();
        }

        /// <summary>
        /// Resolves the instance ID and logs in unless the session already matches the link's login
        /// parameters. It then finds the report to open and loads it into a file whose name is
        /// returned. ReportTree=true or 1 only loads the tree and returns an empty string.
        /// </summary>
        public string doDirectLink(HttpRequest Request, COSWrapper cosWrapper, int SessionLCID)
        {
            try
            {
                if (Request == null)
                {
                    throw new Exception(Resources.Strings.ERROR_WRONG_PARAMETER);
                }

                string InstanceId = GetInstanceIdForDirectLink(Request);

                if (!IsUserLoggedInWhileDirectLink(Request))
                {
                    ExecuteLoginForDirectLink(Request, cosWrapper, SessionLCID, InstanceId);
                }

                string bufferSelChange = GetKeys(Request, "bufferSelChange");
                // Get Report GUID
                string ReportGUID = GetReportGUIDForDirectLink(Request, bufferSelChange, InstanceId);

                // Check if the Report Tree was requested for test purposes
                if (GetKeys(Request, "ReportTree") == "true" || GetKeys(Request, "ReportTree") == "1")
                {
                    this.loadRepositoryTree(InstanceId);
                    return string.Empty;
                }
                // Load Report
                bool reportLoaded = true;
                // Nothing is loaded only when both values are null. That happens when
                // useStartReport=1 but no start report is set and no bufferSelChange was sent.
                if (ReportGUID == null && bufferSelChange == null)
                {
                    // This is only do, if POST or GET has no buffersel & reportid
                    reportLoaded = false;
                }
                if (reportLoaded)
                {
                    return ExecuteLoadReportForDirectLink(Request, ReportGUID, InstanceId);
                }
                {
                    // Reached only when reportLoaded is false, because the branch above returns;
                    // the braces form a plain block, not an else. The last written report file, or
                    // an empty string, is returned.
                    Log.WriteDebug(Resources.Strings.ERROR_NOT_POSSIBLE_TO_CALCULATE_REPORT);
                    return this.CurrentReportFileName != null ? this.CurrentReportFileName : string.Empty;
                }
            }
            catch (LoginCannotConnectToDBException ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
            catch (CannotLoadReportException ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
            catch (DirectLinkSingleReportCatalogException ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
            catch (Exception ex)
            {
                try
                {
                    this.LogOut(string.Empty);
                }
                catch (Exception)
                {
                }

                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Checks if user is logged in while using direct link, and if not, executes the logout and loads new Login.
        /// </summary>
        /// <returns>True if user was already logged in, false otherwise.</returns>
        private bool IsUserLoggedInWhileDirectLink(HttpRequest Request)
        {
            // A parameter that is missing from the request is ignored, so a link without login
            // parameters reuses the current session. Because && binds tighter than ||, each line
            // is its own test of "present and different", compared ignoring case, the password
            // included.
            if (!this.isUserLogedIn)
            {
                return false;
            }
            else
            {
                //- User is logged in and Direct Link does not use the user -> OK, continue
                if (   GetKeys(Request, "loginAuthSys") != null && String.Compare(GetKeys(Request,"loginAuthSys"),this.m_AuthenticationSystemName,true) != 0
                    || GetKeys(Request,"loginName") != null && String.Compare(GetKeys(Request,"loginName"),this.m_User,true) != 0 
                    || GetKeys(Request,"loginPassword") != null && String.Compare(GetKeys(Request,"loginPassword"),this.m_Password,true) != 0 
                    || GetKeys(Request,"loginRepository") != null && String.Compare(GetKeys(Request,"loginRepository"),this.m_Repository,true) != 0
                    || GetKeys(Request,"loginProject") != null && String.Compare(GetKeys(Request,"loginProject"),this.m_ProjectName,true) != 0
                    || GetKeys(Request,"loginReportCatalog") != null && String.Compare(GetKeys(Request,"loginReportCatalog"),this.m_ReportCatalogName,true) != 0)
                {
                    //- If SingleReportCatalogUsage is enabled, abort operation, because user wants a
                    //  specific report catalog using a different login
                    if (Torvodex.onVision.WebServices.Application.Classes.DirectLink.IsParameterOn(GetKeys(Request, "SingleReportCatalog")))
                    {
                        // With SingleReportCatalog switched on, a link that asks for a different
                        // login stops here instead of replacing the current session.
                        throw new DirectLinkSingleReportCatalogException();
                    }
                    //- Login data is NOT the same, then Logout
                    this.LogOut(GetKeys(Request, "InstanceId"));
                    // The session has been logged out with the request's InstanceId, which may be
                    // null, and returning false makes doDirectLink log in again.
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// A missing or empty value becomes the default ID, and numeric text is normalised through
        /// int, so "007" becomes "7". Text that is not a whole number, such as "1.5" or an
        /// overflowing value, falls back to the default. The case-sensitive value "new" instead
        /// picks a fresh number.
        /// </summary>
        private string GetInstanceIdForDirectLink(HttpRequest Request)
        {
            string InstanceId = GetKeys(Request, "InstanceId");

            if (InstanceId == null || InstanceId.Length == 0)
            {
                InstanceId = DEFAULT_INSTANCE_ID;
            }
            try
            {
                InstanceId = Convert.ToInt32(InstanceId).ToString();
            }
            catch (Exception)
            {
                InstanceId = DEFAULT_INSTANCE_ID;

                if (Request["InstanceId"].CompareTo("new") == 0)
                {
                    ArrayList al = TORVODEXSessionVariables.Instance.validInstances;
                    // Starts at count+1 and moves up past IDs already in use. With {"1","2"} the
                    // result is "3"; with {"1","3"} the search starts at 3, finds it taken and
                    // returns "4".
                    int index = al.Count + 1;
                    while (al.Contains(index.ToString()))
                    {
                        index++;
                    }
                    InstanceId = index.ToString();
                }
            }

            return InstanceId;
        }

        /// <summary>
        /// The query string wins over the form when both carry the key. Null means the key is in
        /// neither, while an empty value comes back as "".
        /// </summary>
        public string GetKeys(HttpRequest Request, string _sKey)
        {
            if (Request.QueryString[_sKey] != null)
            {
                return Request.QueryString[_sKey];
            }
            else
            {
                if (Request.Form[_sKey] != null)
                {
                    return Request.Form[_sKey];
                }
            }
            return null;
        }

        /// <summary>
        /// If neither repository nor provider is given, the session is logged out and no login
        /// happens. SetCosData runs before the project lookup because getProjectByName reads
        /// projects through the wrapper's credentials. A missing project GUID or catalog GUID
        /// throws; otherwise the normal login chain runs and client regional settings are sent.
        /// </summary>
        private bool ExecuteLoginForDirectLink(HttpRequest Request, COSWrapper cosWrapper, int SessionLCID, string InstanceId)
        {
            string UserName = GetUserNameForDirectLink(Request);
            string Password = GetPasswordForDirectLink(Request);
            string Repository = GetRepositoryForDirectLink(Request);

            string providerName = GetProviderNameForDirectLink(Request);

            if (Repository == null && providerName == null)
            {
                LogOut(string.Empty);
                return false;
            }

            string providerGUID = GetProviderGUIDForDirectLink(Request, cosWrapper, Repository, providerName);

            SetCosData(Request, cosWrapper, Repository, UserName, Password, providerName, providerGUID);

            string projectName = GetProjectNameForDirectLink(Request);
            string projectGUID = GetProjectGUIDForDirectLink(Request, cosWrapper, Repository, UserName, Password, projectName, providerGUID);

            if (projectGUID == null)
            {
                throw new Exception(Resources.Strings.Ex_DirectlinkWrongProject);
            }

            string reportcatalogName = GetReportCatalogNameForDirectLink(Request);
            string reportcatalogGuid = GetReportCatalogGUIDForDirectLink(Request, cosWrapper, projectName, projectGUID, reportcatalogName);

            if (string.IsNullOrEmpty(reportcatalogGuid))
            {
                throw new Exception(Resources.Strings.Ex_DirectlinkWrongCatalog);
            }

            // makeContextUrl stores UserName as m_User when NT authentication is off.
            // SetProperties below therefore receives the link's user name through m_User.
            this.makeContextUrl(UserName, "-1", InstanceId);

            string CL = GetKeys(Request, "CL");
            // The CL parameter selects the culture, falling back to the session LCID. The HN, HL
            // and HT parameters then feed the number, list and time-shift samples that
            // SetProperties parses.
            System.Globalization.CultureInfo oCI = this.setRegionalSettings(SessionLCID, CL);

            this.SetProperties(m_User, m_Password, m_AuthenticationSystemGuid, GetKeys(Request, "HN"),
                GetKeys(Request, "HD"), GetKeys(Request, "HC"), GetKeys(Request, "HL"), GetKeys(Request, "HT"), oCI);
            try
            {
                // Guid.Parse throws for a provider value that is not a GUID. That exception is not
                // caught here and reaches the generic handler in doDirectLink, which logs out.
                this.SetLoginSessionVariables(UserName, Password, Repository, Guid.Parse(providerGUID), projectName, projectGUID, reportcatalogName, reportcatalogGuid);
                this.doLogin(Repository, projectName, projectGUID, reportcatalogName, reportcatalogGuid, InstanceId, cosWrapper);
            }
            catch (LoginCannotConnectToDBException ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }

            // Skipped when the database connection failed, because that exception leaves the
            // method before this line.
            SetUserRegionalSettings(InstanceId);
            return true;
        }

        /// <summary>
        /// Copies the login choice back from the session variables only while m_Repository still
        /// holds the sentinel. This comparison is case-sensitive, unlike the one in
        /// IsAlreadyLoggedOut.
        /// </summary>
        public void SetConnectionData()
        {
            // if from form...
            // { m_Repository, m_user, and so on is not filled
            if (String.Compare("Still unknown", m_Repository) == 0)
            {
                m_Repository = TORVODEXSessionVariables.Instance.LoginRepository;
                m_ProjectName = TORVODEXSessionVariables.Instance.LoginProjectName;
                m_ReportCatalogName = TORVODEXSessionVariables.Instance.LoginReportCatalogName;
                m_AuthenticationSystemGuid = TORVODEXSessionVariables.Instance.LoginProviderGUID;
            }
        }

        /// <summary>
        /// The user name comes from the first source that applies: federation authentication, NT
        /// authentication, the Cas single sign-on, then the loginName parameter.
        /// </summary>
        private string GetUserNameForDirectLink(HttpRequest request)
        {
            if (Torvodex.onVision.WebServices.Services.IFSProvider.IsFederationAuthentication)
            {
                string repository = GetRepositoryForDirectLink(request);
                var ifsProvider = Torvodex.onVision.WebServices.Services.ServiceLocator.Instance.GetService<Torvodex.onVision.WebServices.Services.IFSProvider>();
                return ifsProvider.GetUserName(repository);
            }
            else if (m_UseNTAuthentication)
            {
                return m_User;
            }
            else if (Cas.Singleton.IsDorverenSsoEnabled())
            {
                return Cas.Singleton.GetDorverenUserName();
            }
            else
            {
                return GetKeys(request, "loginName");
            }
        }

        /// <summary>
        /// loginPW takes precedence and is decrypted with the fixed key. A missing password ends up
        /// as an empty string, never null.
        /// </summary>
        private string GetPasswordForDirectLink(HttpRequest request)
        {
            //- If we have loginPW, the password is DES encrypted
            string Password = GetKeys(request, "loginPW");
            if (Password == null)
            {
                Password = GetKeys(request, "loginPassword");
            }
            else
            {
                Password = DecryptString(Password, GenerateKey());
            }

            if (Password == null)
            {
                Password = string.Empty;
            }

            return Password;
        }

        private string GetRepositoryForDirectLink(HttpRequest request)
        {
            return GetKeys(request, "loginRepository");
        }

        private string GetProviderNameForDirectLink(HttpRequest request)
        {
            return GetKeys(request, "loginAuthSys");
        }

        /// <summary>
        /// An explicit loginAuthSysGuid wins; otherwise the provider name is looked up in the
        /// repository.
        /// </summary>
        private string GetProviderGUIDForDirectLink(HttpRequest request, COSWrapper cosWrapper, string repository, string provider)
        {
            string providerGUID = GetKeys(request, "loginAuthSysGuid");
            if (providerGUID == null)
            {
                providerGUID = this.getAuthenticationSystemGuid(repository, provider, cosWrapper);
            }
            return providerGUID;
        }

        /// <summary>
        /// A missing project name becomes "", which getProjectByName can compare without a null
        /// check.
        /// </summary>
        private string GetProjectNameForDirectLink(HttpRequest request)
        {
            string projectName = GetKeys(request, "loginProject");
            return projectName == null ? string.Empty : projectName;
        }

        /// <summary>
        /// An explicit loginProjectGuid wins. Otherwise the project is found by name through the
        /// wrapper, and null means no project matched.
        /// </summary>
        private string GetProjectGUIDForDirectLink(HttpRequest request, COSWrapper cosWrapper, string repository, string username, string password, string project, string providerGUID)
        {
            string projectGUID = GetKeys(request, "loginProjectGuid");
            if (projectGUID == null)
            {
                CosProject proj = this.getProjectByName(repository, username, password, providerGUID, project, cosWrapper);
                if (proj != null)
                {
                    projectGUID = proj.Guid.ToString();
                }
            }
            return projectGUID;
        }

        private string GetReportCatalogNameForDirectLink(HttpRequest request)
        {
            string reportcatalog = GetKeys(request, "loginReportCatalog");
            return reportcatalog == null ? string.Empty : reportcatalog;
        }

        /// <summary>
        /// An explicit loginReportCatalogGuid wins. The lookup returns "" when no catalog matches,
        /// which the caller treats as an error.
        /// </summary>
        private string GetReportCatalogGUIDForDirectLink(HttpRequest request, COSWrapper cosWrapper, string project, string projectGUID, string reportcatalog)
        {
            string reportcatalogGuid = GetKeys(request, "loginReportCatalogGuid");
            if (reportcatalogGuid == null)
            {
                reportcatalogGuid = this.GetReportCatalogGuidByProjectGuid(project, projectGUID, reportcatalog, cosWrapper);
            }
            return reportcatalogGuid;
        }

        /// <summary>
        /// Gets the provider GUID and provider kind from the credentials through the factory, then
        /// passes them as strings to the overload below.
        /// </summary>
        public void SetCosData(HttpRequest request, COSWrapper cosWrapper, string repository,
            Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services.Credentials.ICredentials credentials)
        {
            var credentialsFactory = Torvodex.onVision.WebServices.Services.ServiceLocator.Instance.GetService<Torvodex.onVision.WebServices.Services.Credentials.ICredentialsFactory>();
            Guid providerGuid;
            Dorveren.BI.Repository.Sso.SsoDefinition.Provider provider;
            credentialsFactory.GetProviderInfo(credentials, out providerGuid, out provider);
            this.SetCosData(request, cosWrapper, repository, credentials.UserName, credentials.Password, provider.ToString(), providerGuid.ToString());
        }

        /// <summary>
        /// Sets repository, user, password and provider GUID on the wrapper. With Cas single
        /// sign-on on, the extra logon parameters are "1" plus a proxy ticket; otherwise they come
        /// from the logonParameter fields. The provider name is kept for later link comparisons.
        /// </summary>
        public void SetCosData(HttpRequest request, COSWrapper cosWrapper, string repository,
            string username, string password, string provider, string providerGuid)
        {
            cosWrapper.COSName = repository;
            cosWrapper.UserName = username;
            cosWrapper.Password = password;
            cosWrapper.ProviderGuid = providerGuid;

            if (Cas.Singleton.IsDorverenSsoEnabled())
            {
                cosWrapper.AdditionalLogonParameters = new string[] { "1", Cas.Singleton.GetProxyTicket() };
            }
            else
            {
                cosWrapper.AdditionalLogonParameters = this.GetAdditionalLogonParametersFromRequest(request);
            }

            m_AuthenticationSystemName = provider;
        }

        /// <summary>
        /// useStartReport=1 returns the start report, which may be null. A non-empty
        /// bufferSelChange returns "", so the selection buffer drives the load. Otherwise
        /// reportName, passed through unchanged, or reportGUID must be present, or
        /// CannotLoadReportException is thrown.
        /// </summary>
        private string GetReportGUIDForDirectLink(HttpRequest Request, string bufferSelChange, string InstanceId)
        {
            // Report GUID
            if (GetKeys(Request, "useStartReport") != null && GetKeys(Request, "useStartReport") == "1")
            {
                return m_StartReport;
            }
            else
            {
                if (string.IsNullOrEmpty(bufferSelChange))
                {
                    string ReportGUID = string.Empty;
                    string name = GetKeys(Request, "reportName");
                    if (!string.IsNullOrEmpty(name))
                    {
                        ReportGUID = this.mapReportNameToGUID(name, InstanceId);
                        if (string.IsNullOrEmpty(ReportGUID))
                        {
                            throw new CannotLoadReportException(Resources.Strings.ERROR_INVALID_REPORT_NAME);
                        }
                    }
                    else
                    {
                        ReportGUID = GetKeys(Request, "reportGUID");
                        if (string.IsNullOrEmpty(ReportGUID))
                        {
                            throw new CannotLoadReportException(Resources.Strings.ERROR_INVALID_REPORT_NAME);
                        }
                    }

                    return ReportGUID;
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Range and Values are used only when both are present. The result page is written to a
        /// file, and the instance ID is added to the valid instances if it is new. A write failure
        /// becomes a plain Exception whose message ends with the report GUID.
        /// </summary>
        private string ExecuteLoadReportForDirectLink(HttpRequest Request, string ReportGUID, string InstanceId)
        {
            string[] Range = null, Values = null;

            string strRange = GetKeys(Request, "Range"), strValues = GetKeys(Request, "Values");

            if (strRange != null && strValues != null)
            {
                // Values is decoded as a whole before splitting on ';', and each piece is then
                // re-encoded. For example "a&amp;b;c" decodes to "a&b;c", splits into "a&b" and
                // "c", and is sent as "a&amp;b" and "c".
                strValues = System.Web.HttpContext.Current.Server.HtmlDecode(strValues);
                Range = strRange.Split(';');
                Values = strValues.Split(';');

                for (int i = 0; i < Values.Length; i++)
                {
                    Values[i] = System.Web.HttpContext.Current.Server.HtmlEncode(Values[i]);
                }
            }
            CurrentReportFileName = null;

            Torvodex.onVision.WebServices.Commands.LoadReportSpecialCommand c = new Torvodex.onVision.WebServices.Commands.LoadReportSpecialCommand(ReportGUID, Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryString(Request), Range, Values);
            c.InstanceId = InstanceId;

            string XmlCmdResult = string.Empty;
            c.Execute(out XmlCmdResult);

            // This result is not passed through HandleExecuteCommandResult. An empty result is
            // replaced by an inline error page, so a file is still written and returned.
            if (string.IsNullOrEmpty(XmlCmdResult))
            {
                XmlCmdResult = "<html><body><center><b><br>Error!<br>" + Resources.Strings.ERROR_REPORT_GUID_NOT_VALID + "</b></center></body></html>";
            }

            string html_filename = string.Empty;
            try
            {
                html_filename = this.WriteHtmlIntoFile(XmlCmdResult, InstanceId);
                CurrentReportFileName = html_filename;

                ArrayList InstanceArray = TORVODEXSessionVariables.Instance.validInstances;
                // existingInstance stays true when the ID is not in the list yet, and only then is
                // the ID added, so each ID appears once.
                bool existingInstance = true;
                for (int i = 0; i < InstanceArray.Count; i++)
                {
                    if (InstanceArray[i].Equals(InstanceId))
                    {
                        existingInstance = false;
                        break;
                    }
                }

                if (existingInstance)
                {
                    InstanceArray.Add(InstanceId);
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                string text = Resources.Strings.ERROR_NOT_POSSIBLE_TO_CALCULATE_REPORT;
                throw new Exception(text + ReportGUID);
            }
            return html_filename;
        }

        /// <summary>
        /// Decrypt a DES encrypted string given as underscore separated byte values
        /// </summary>
        /// <param name="sInputStr"></param>
        /// <returns></returns>
        static string DecryptString(string sInputStr, string sKey)
        {
            // The first token before an underscore is skipped, so "_12_200_7" decrypts the bytes
            // 12, 200 and 7. Each token must be a number from 0 to 255, or Convert.ToByte throws.
            // The ASCII bytes of sKey serve as both key and IV, and every decrypted byte becomes
            // the char with the same code.
            if (sInputStr.Length == 0)
            {
                return "";
            }

            string[] Encrypted = (sInputStr.Split("_".ToCharArray()));
            byte[] cypher = new byte[Encrypted.Length - 1];

            for (int i = 1; i < Encrypted.Length; i++)
            {
                cypher[i - 1] = Convert.ToByte(Encrypted[i]);
            }

            System.Security.Cryptography.DESCryptoServiceProvider des = new System.Security.Cryptography.DESCryptoServiceProvider();
            des.Key = System.Text.ASCIIEncoding.ASCII.GetBytes(sKey);
            des.IV = System.Text.ASCIIEncoding.ASCII.GetBytes(sKey);

            System.Security.Cryptography.ICryptoTransform icTf = des.CreateDecryptor();
            byte[] result = icTf.TransformFinalBlock(cypher, 0, cypher.Length);

            System.Text.StringBuilder SB = new System.Text.StringBuilder();
            for (int i = 0; i < result.Length; i++)
            {
                SB.Append((char)result[i]);
            }

            return SB.ToString();
        }

        /// <summary>
        /// Returns a fixed eight-character string, the length that DES needs for the key and IV
        /// built from it in DecryptString.
        /// </summary>
        private static string GenerateKey()
        {
            System.Security.Cryptography.DESCryptoServiceProvider desCrypto = (System.Security.Cryptography.DESCryptoServiceProvider)(System.Security.Cryptography.DES.Create());
            return "XXXXXXXX";
        }

        /// <summary>
        /// Collects the grid cells from the posted keys, and returns "" without calling the backend
        /// when there are none. A WebJump value in the result goes to ActionResult. A new HTML file
        /// is written only when the command returned content; otherwise "" is returned and the
        /// current file name stays.
        /// </summary>
        public string doWriteBack(NameValueCollection Keys, string InstanceId, ref string ActionResult)
        {
            try
            {
                ActionResult = string.Empty;

                List<Torvodex.onVision.WebServices.Commands.WriteBackValue> writeBackValues = GetWriteBackValues(Keys);
                if (writeBackValues.Count == 0)
                {
                    return string.Empty;
                }
                Torvodex.onVision.WebServices.Commands.WriteBackCommand c = new Torvodex.onVision.WebServices.Commands.WriteBackCommand(writeBackValues);
                c.InstanceId = InstanceId;

                string html_filename = string.Empty;
                string XmlCommandResult = string.Empty;

                c.Execute(out XmlCommandResult);

                string XmlResult = HandleExecuteCommandResult(c);
                ActionResult = GetActionResultFromXml(XmlResult);

                if (!string.IsNullOrEmpty(XmlCommandResult))
                {
                    try
                    {
                        html_filename = WriteHtmlIntoFile(XmlCommandResult, InstanceId);
                        CurrentReportFileName = html_filename;
                    }
                    catch (Exception ex)
                    {
                        Log.WriteDebug(ex);
                        throw new TORVODEXException(ex.ToString());
                    }
                }
                return html_filename;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotWriteBackException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotWriteBackException(ex.Message);
            }
        }
        #endregion Work with Reports and WriteBack

        #region Action Methods
        /// <summary>
        /// isPOV picks the POV or the list-view selection command, and PovId is passed as the
        /// control ID to either. As with write-back, a file is written only for a non-empty result,
        /// and WebJump text is returned through ActionResult.
        /// </summary>
        public string changeSelection(bool isPOV, string PovId, string Index, string InstanceId, ref string ActionResult)
        {
            try
            {
                ActionResult = string.Empty;

                Torvodex.onVision.WebServices.Commands.InstanceDependantCommand cmd = null;
                if (isPOV)
                {
                    cmd = new Torvodex.onVision.WebServices.Commands.PovSelChangeCommand(PovId, Index);
                }
                else
                {
                    cmd = new Torvodex.onVision.WebServices.Commands.ListViewSelChangeCommand(PovId, Index);
                }
                cmd.InstanceId = InstanceId;

                string html_filename = string.Empty;
                string XmlCommandResult = string.Empty;

                cmd.Execute(out XmlCommandResult);
                string XmlResult = HandleExecuteCommandResult(cmd);
                ActionResult = GetActionResultFromXml(XmlResult);

                if (!string.IsNullOrEmpty(XmlCommandResult))
                {
                    try
                    {
                        html_filename = WriteHtmlIntoFile(XmlCommandResult, InstanceId);
                        CurrentReportFileName = html_filename;
                    }
                    catch (Exception ex)
                    {
                        Log.WriteDebug(ex);
                        throw new TORVODEXException(ex.ToString());
                    }
                }
                return html_filename;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotChangeSelectionException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotChangeSelectionException(ex.Message);
            }
        }

        /// <summary>
        /// Sends the button name, mouse button, mode and write-back cell, then follows the same
        /// result handling as changeSelection.
        /// </summary>
        public string doButtonClick(string ButtonName, string MouseButton, int ButtonMode, string WritebackCell, string InstanceId, ref string ActionResult)
        {
            try
            {
                ActionResult = string.Empty;

                Torvodex.onVision.WebServices.Commands.ButtonClickCommand cmd = new Torvodex.onVision.WebServices.Commands.ButtonClickCommand(ButtonName, MouseButton, ButtonMode, WritebackCell);
                cmd.InstanceId = InstanceId;

                string html_filename = string.Empty;
                string XmlCommandResult = string.Empty;

                cmd.Execute(out XmlCommandResult);
                string XmlResult = HandleExecuteCommandResult(cmd);
                ActionResult = GetActionResultFromXml(XmlResult);

                if (!string.IsNullOrEmpty(XmlCommandResult))
                {
                    try
                    {
                        html_filename = WriteHtmlIntoFile(XmlCommandResult, InstanceId);
                        CurrentReportFileName = html_filename;
                    }
                    catch (Exception ex)
                    {
                        Log.WriteDebug(ex);
                        throw new TORVODEXException(ex.ToString());
                    }
                }
                return html_filename;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotDoButtonClickException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotDoButtonClickException(ex.Message);
            }
        }

        /// <summary>
        /// ActionType 1 drills across, 6 drags and drops, and any other value drills down. Only a
        /// DragDrop result is written to a file, so the other actions return "" and leave
        /// CurrentReportFileName unchanged.
        /// </summary>
        public string doAction(int ActionType, string CellPosition, string MouseButton, string InstanceId, ref string ActionResult)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.InstanceDependantCommand cmd = null;
                if (ActionType == 1)
                {
                    cmd = new Torvodex.onVision.WebServices.Commands.DrillJumpCommand(CellPosition, MouseButton);
                }
                else if (ActionType == 6)
                {
                    // "R1_2-R3_4" becomes "R1:2-R3:4" and splits on '-'. Dropping each part's
                    // first character gives from "1:2" and to "3:4". Input without '-' throws
                    // IndexOutOfRangeException, which the last catch rethrows unchanged.
                    string ss = CellPosition.Replace("_", ":");
                    string[] ssarr = ss.Split('-');
                    string from = ssarr[0].Substring(1);
                    string to = ssarr[1].Substring(1);
                    cmd = new Torvodex.onVision.WebServices.Commands.DragDropCommand(from, to);
                }
                else
                {
                    cmd = new Torvodex.onVision.WebServices.Commands.DrillDownCommand(CellPosition);
                }
                cmd.InstanceId = InstanceId;

                string html_filename = string.Empty;
                string XmlCommandResult = string.Empty;


                cmd.Execute(out XmlCommandResult);

                string XmlResult = HandleExecuteCommandResult(cmd);
                ActionResult = GetActionResultFromXml(XmlResult);

                if (!string.IsNullOrEmpty(XmlCommandResult) && String.Compare(cmd.Id, "DragDrop", true) == 0)
                {
                    try
                    {
                        html_filename = WriteHtmlIntoFile(XmlCommandResult, InstanceId);
                        CurrentReportFileName = html_filename;
                    }
                    catch (Exception ex)
                    {
                        Log.WriteDebug(ex);
                        throw new TORVODEXException(ex.ToString());
                    }
                }
                return html_filename;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                if (ActionType == 1)
                {
                    throw new CannotDrillJumpException(ex.getUserMessage());
                }
                throw new CannotDrillDownException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Runs the finish-jump command and passes any WebJump text back through ActionResult. No
        /// file is written, so the return value is always "".
        /// </summary>
        public string doFinishJump(string ButtonName, int Index, string InstanceId, ref string ActionResult)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.FinishJumpCommand cmd = new Torvodex.onVision.WebServices.Commands.FinishJumpCommand(ButtonName, Index.ToString());
                cmd.InstanceId = InstanceId;

                string html_filename = string.Empty;
                string XmlCommandResult = string.Empty;

                cmd.Execute(out XmlCommandResult);

                string XmlResult = HandleExecuteCommandResult(cmd);
                ActionResult = GetActionResultFromXml(XmlResult);

                return html_filename;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotFinishJumpException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotFinishJumpException(ex.Message);
            }
        }

        /// <summary>
        /// A result page is written only when ReloadReport is true and the command returned
        /// content. Failures are reported as CannotFinishJumpException.
        /// </summary>
        public string doFinishAction(string Token, string Params, string InstanceId, bool ReloadReport, ref string ActionResult)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.FinishActionCommand cmd = new Torvodex.onVision.WebServices.Commands.FinishActionCommand(Token, Params);
                cmd.InstanceId = InstanceId;

                string html_filename = string.Empty;
                string XmlCommandResult = string.Empty;

                cmd.Execute(out XmlCommandResult);

                string XmlResult = HandleExecuteCommandResult(cmd);
                ActionResult = GetActionResultFromXml(XmlResult);

                if (!string.IsNullOrEmpty(XmlCommandResult))
                {
                    try
                    {
                        if (ReloadReport)
                        {
                            html_filename = WriteHtmlIntoFile(XmlCommandResult, InstanceId);
                            CurrentReportFileName = html_filename;
                        }
                    }
                    catch (Exception ex)
                    {
                        Log.WriteDebug(ex);
                        throw new TORVODEXException(ex.ToString());
                    }
                }
                return html_filename;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotFinishJumpException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotFinishJumpException(ex.Message);
            }
        }
        #endregion Action Methods

        #region COSWrapper Code

        /// <summary>
        /// Returns the text of the first WebJump element anywhere in the status XML, or "" when
        /// there is none or the XML does not parse. The null resolver stops the parser from
        /// fetching external resources.
        /// </summary>
        private string GetActionResultFromXml(string xmlResult)
        {
            try
            {
                XmlDocument ActionResultDocument = new XmlDocument();
                ActionResultDocument.XmlResolver = null;
                ActionResultDocument.LoadXml(xmlResult);

                XmlNode node = ActionResultDocument.SelectSingleNode("//WebJump");

                if (node != null && node.InnerText.Length > 0)
                {
                    return node.InnerText;
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
            }
            return string.Empty;
        }
        /// <summary>
        /// Every command result passes through here. An error status throws:
        /// LoginCannotConnectToDBException when the result asks for the database connection
        /// manager, otherwise GeneralExecuteCommandException with all errors joined by
        /// "&lt;br&gt;". Any other status records a returned report GUID and yields the status XML,
        /// which callers parse for WebJump.
        /// </summary>
        private string HandleExecuteCommandResult(Torvodex.onVision.WebServices.Commands.Command command)
        {
            if (command == null)
            {
                return string.Empty;
            }

            // Process XML result
            if (command.Status == Torvodex.onVision.WebServices.Commands.CommandStatus.Error)
            {
                // if connection check has failed
                if (command.Result.ShowDbConnectionManager)
                {
                    throw new LoginCannotConnectToDBException();
                }
                else
                {
                    // Display Error Message
                    string strError = command.Result.GetCombinedErrors("<br>");
                    throw new GeneralExecuteCommandException(strError);
                }
            }
            else
            {
                if (!string.IsNullOrEmpty(command.Result.ReportGuid))
                {
                    this.m_CurrentReportGUID = command.Result.ReportGuid;
                }

                return command.StatusXml;
            }
        }

        /// <summary>
        /// False for empty text, text not starting with '&lt;', text that does not parse, and a
        /// type node of "3" or "6". True otherwise, including XML without a type node.
        /// </summary>
        private bool GetActionExecutionResult(string ActionResult)
        {
            try
            {
                if (string.IsNullOrEmpty(ActionResult) || ActionResult[0] != '<')
                {
                    return false;
                }
                XmlDocument ActionResultDocument = new XmlDocument();
                ActionResultDocument.XmlResolver = null;
                ActionResultDocument.LoadXml(ActionResult);
                XmlNode node = ActionResultDocument.SelectSingleNode("//type");
                if (node != null && node.InnerText.Length > 0)
                {
                    string xmlnode_val = node.InnerText;

                    if (String.Compare("3", xmlnode_val, true) == 0)
                    {
                        // on warning - keep on going
                        return false;
                    }

                    if (String.Compare("6", xmlnode_val, true) == 0)
                    {
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                return false;
            }
            return true;
        }

        /// <summary>
        /// For session "abc", instance "2" at 14:30:05.123 the name is
        /// "abc_2_143005123_report.html". Only the name is returned, not the path. Two writes for
        /// the same session and instance within one millisecond produce the same name, and the
        /// second overwrites the first.
        /// </summary>
        private string WriteHtmlIntoFile(string HtmlContent, string InstanceId)
        {
            string filename = m_SessionID + "_" + InstanceId + "_" + getTimeStamp() + S_TORVODEX_ONVISION_REPORT_FILE_TAIL;
            string path = m_WorkingFolderPath + Path.DirectorySeparatorChar + filename;
            using (StreamWriter sw = File.CreateText(path))
            {
                // The three UTF-8 byte-order-mark bytes go straight to the underlying stream
                // before the writer has produced anything, so they come first in the file.
                // File.CreateText's writer does not emit a mark of its own.
                sw.BaseStream.WriteByte(0xef);
                sw.BaseStream.WriteByte(0xbb);
                sw.BaseStream.WriteByte(0xbf);
                sw.Write(HtmlContent);
                sw.Close();
            }
            return filename;
        }

        #endregion COSWrapper Code

        /// <summary>
        /// Builds one write-back value per key containing "e_grd", with row and column taken from
        /// the key. It also reads two positional flags. The third-last key must be isIWB followed
        /// by direction and cell, and the fourth-last key isHidden. With fewer than four keys an
        /// index goes negative and the indexer throws.
        /// </summary>
        private List<Torvodex.onVision.WebServices.Commands.WriteBackValue> GetWriteBackValues(NameValueCollection Keys)
        {
            // Get keys
            List<Torvodex.onVision.WebServices.Commands.WriteBackValue> oWriteBackValues = new List<Torvodex.onVision.WebServices.Commands.WriteBackValue>();

            Torvodex.onVision.WebServices.Commands.WriteBackValue oWriteBackValue = null;

            if (Keys != null)
            {
                int size = Keys.AllKeys.Length;
                int isHiddenKeyIndex = size - 3;

                // conditional execution of immediate write back
                if (Keys[isHiddenKeyIndex] != null && Keys.AllKeys[isHiddenKeyIndex].IndexOf("isIWB") > -1)
                {
                    // The three immediate write-back values are taken by position right after the
                    // isIWB key, so the form must post them in that order.
                    TORVODEXSessionVariables.Instance.ImmediateWriteBackExecuted = Convert.ToBoolean(Keys[isHiddenKeyIndex]);
                    TORVODEXSessionVariables.Instance.ImmediateWriteBackDirection = Keys[isHiddenKeyIndex + 1];
                    TORVODEXSessionVariables.Instance.ImmediateWriteBackCell = Keys[isHiddenKeyIndex + 2];
                }

                // conditional execution of writeback by saveDialog
                int isHiddenKeyIndex2 = isHiddenKeyIndex - 1;
                if (Keys[isHiddenKeyIndex2] != null && Keys.AllKeys[isHiddenKeyIndex2].IndexOf("isHidden") > -1)
                {
                    TORVODEXSessionVariables.Instance.WriteBackBySaveDialogExecuted = Convert.ToBoolean(Keys[isHiddenKeyIndex2]);
                }


                for (int i = 0; i < size; i++)
                {
                    if (Keys.AllKeys[i].IndexOf("e_grd") > -1)
                    {
                        // "e_grd_5_3" becomes "5_3": row 5, column 3. A part that is not a number
                        // makes Convert.ToInt32 throw, and doWriteBack reports that as
                        // CannotWriteBackException.
                        string parsString = Keys.AllKeys[i].Replace("e_grd_", string.Empty);

                        // additional control for iwb. in case it's a SaveDialog writeback, the current position of the SaveDialog cell is stored 
                        if (TORVODEXSessionVariables.Instance.ImmediateWriteBackExecuted && string.IsNullOrEmpty(TORVODEXSessionVariables.Instance.ImmediateWriteBackCell))
                        {
                            // Immediate write-back without a cell falls back to the first edited
                            // grid cell, written as "row:col", for example "5:3".
                            TORVODEXSessionVariables.Instance.ImmediateWriteBackCell = parsString.Substring(0, parsString.IndexOf("_")) + ":" + parsString.Substring(parsString.IndexOf("_") + 1);
                        }

                        int iRow = Convert.ToInt32(parsString.Substring(0, parsString.IndexOf("_")));
                        int iCol = Convert.ToInt32(parsString.Substring(parsString.IndexOf("_") + 1));
                        oWriteBackValue = new Torvodex.onVision.WebServices.Commands.WriteBackValue(iRow, iCol, Keys[i]);
                        oWriteBackValues.Add(oWriteBackValue);
                    }
                }
            }
            return oWriteBackValues;
        }

        /// <summary>
        /// Prints the given report, or the current report when no GUID is given, to a PDF path in
        /// the working folder. On success the file name taken from the returned path is returned;
        /// any other status throws with the command's error text, which the catch turns into
        /// CannotLoadPDFException.
        /// </summary>
        public string loadPDF(string InstanceId, string ReportGUID)
        {
            try
            {
                string pdf_filename = string.Empty;
                Torvodex.onVision.WebServices.Commands.ExecuteReportPrint cmd = new Torvodex.onVision.WebServices.Commands.ExecuteReportPrint();
                cmd.InstanceId = InstanceId;

                //For a single report, check if a ReportGUID is provided.
                //If no GUID, take @CurrentReportGUID
                if (String.IsNullOrEmpty(ReportGUID))
                {
                    ReportGUID = m_CurrentReportGUID;
                }

                cmd.CurrentScheduledTask = null;
                cmd.ReportFileName = this.GetReportFileName(ReportGUID, InstanceId);

                string XmlCmdResult = string.Empty;
                Torvodex.onVision.WebServices.Commands.CommandStatus cmdStatus = cmd.Execute(out XmlCmdResult);
                if (cmdStatus == Torvodex.onVision.WebServices.Commands.CommandStatus.Success)
                {
                    pdf_filename = XmlCmdResult;
                    pdf_filename = System.IO.Path.GetFileName(pdf_filename);
                    return pdf_filename;
                }

                throw new TORVODEXException(cmd.ErrorDescription);
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CannotLoadPDFException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new CannotLoadPDFException(ex.Message);
            }
        }

        /// <summary>
        /// Builds a PDF file-export task for a single report. Its book comes from the backend, and
        /// the file is delivered into the working folder.
        /// </summary>
        private Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskDefinition GetScheduledTaskDefinitionForLoadPDF(string ReportGUID, string InstanceId)
        {
            Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskDefinition scheduledMail = new WSDataProvider.Schedules.ScheduledTaskDefinition();
            scheduledMail.ID = new Guid();

            scheduledMail.Book = this.GetReportBookForSingleReport(ReportGUID, InstanceId);
            scheduledMail.BookType = Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskBookType.Report;
            scheduledMail.Type = Torvodex.onVision.WSDataProvider.Schedules.ScheduleType.FileExport;
            scheduledMail.OutputFormat = Torvodex.onVision.WSDataProvider.Schedules.ScheduleOutputFormat.PDF;
            scheduledMail.Export = this.GetScheduledTaskDelivery();
            return scheduledMail;
        }

        /// <summary>
        /// Exports to the file system in the working folder, using file names only and overwriting
        /// existing files.
        /// </summary>
        private Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskExport GetScheduledTaskDelivery()
        {
            return new Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskExport()
            {
                DeliveryTarget = Torvodex.onVision.WSDataProvider.Schedules.FileDeliveryTarget.FileSystem,
                Destination = this.WorkingFolderPath,
                FilenameSuffix = Torvodex.onVision.WSDataProvider.Schedules.NameGenerationMode.FilenameOnly,
                OverwriteFiles = true
            };
        }

        /// <summary>
        /// Asks the backend for the book that wraps one report. A first report without a file name
        /// gets "&lt;ReportID&gt;_&lt;SessionID&gt;_&lt;time&gt;". Any failure, including a book
        /// with no reports, becomes CannotGetReportBookDefinitionException.
        /// </summary>
        private Torvodex.onVision.WSDataProvider.Books.ReportBook GetReportBookForSingleReport(string ReportID, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WSDataProvider.Books.ReportBook book = new WSDataProvider.Books.ReportBook();

                Torvodex.onVision.WebServices.Commands.CommandStatus result = new Torvodex.onVision.WebServices.Commands.GetBookDefinitionForReport(ReportID)
                {
                    InstanceId = InstanceId
                }.Execute(out book);

                if (result.Equals(Torvodex.onVision.WebServices.Commands.CommandStatus.Success) && book != null)
                {
                    if (string.IsNullOrEmpty(book.Reports[0].ReportFileName))
                    {
                        book.Reports[0].ReportFileName = ReportID + "_" + this.SessionID + "_" + getTimeStamp();
                    }
                    return book;
                }
                else
                {
                    throw new CannotGetReportBookDefinitionException();
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex.ToString());
                throw new CannotGetReportBookDefinitionException();
            }
        }

        /// <summary>
        /// Reads the file name of the book's first report; a book without reports throws.
        /// </summary>
        private string GetReportFileName(Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskDefinition task)
        {
            return task.Book.Reports[0].ReportFileName;
        }

        /// <summary>
        /// Returns the full path, for example "&lt;folder&gt;/abc_1_143005123_&lt;ReportID&gt;.pdf"
        /// for session "abc" and instance "1".
        /// </summary>
        private string GetReportFileName(string ReportID, string InstanceId)
        {
            string fileName = this.SessionID + "_" + InstanceId + "_" + getTimeStamp() + "_" + ReportID + ".pdf";
            string path = m_WorkingFolderPath +
               Path.DirectorySeparatorChar + fileName;
            return path;
        }

        #region Copy file with Report Content ...

        /// <summary>
        /// Saves the given content as "&lt;session&gt;_&lt;instance&gt;_&lt;cleaned
        /// name&gt;_xml.xpt" in the working folder and returns the relative URL below ./temp/,
        /// which matches the folder constant. Failures become ExportToExcelFailedException.
        /// </summary>
        public string GetExportReportContent(string DocumentName, string FileExtension, string Content, string InstanceId)
        {
            try
            {
                string sFileName = this.ReplaceSomeChars(DocumentName);
                string file_name = this.m_SessionID + "_" + InstanceId + "_" + sFileName + "_xml.xpt";
                string file_with_path = m_WorkingFolderPath + "/" + file_name;
                bool fileCreated = this.CreateFile(file_with_path, Content);
                if (fileCreated)
                {
                    return "./temp/" + file_name;
                }
                throw new TORVODEXException(Resources.Strings.ERROR_CANNOT_CREATE_ASP_FILE, false);
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new ExportToExcelFailedException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new ExportToExcelFailedException(ex.Message);
            }
        }

        /// <summary>
        /// Writes the export command's result as
        /// "&lt;session&gt;_&lt;instance&gt;_&lt;time&gt;_report.xpt". Success and Warning both
        /// count as done, and any other status throws.
        /// </summary>
        public string GetExportToExcelContent(string ReportName, string InstanceId)
        {
            try
            {
                string sFileName = String.Format("{0}_{1}_{2}_report", m_SessionID, InstanceId, this.getTimeStamp());

                Torvodex.onVision.WebServices.Commands.ExportToExcelCommand cmd = new Torvodex.onVision.WebServices.Commands.ExportToExcelCommand();
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);

                if (cmd.Status == Torvodex.onVision.WebServices.Commands.CommandStatus.Success
                    || cmd.Status == Torvodex.onVision.WebServices.Commands.CommandStatus.Warning)
                {
                    string file_with_path = m_WorkingFolderPath + "/" + sFileName + ".xpt";
                    bool fileCreated = this.CreateFile(file_with_path, XmlCommandResult);

                    if (fileCreated)
                    {
                        return "./temp/" + sFileName + ".xpt";
                    }
                    throw new TORVODEXException(Resources.Strings.ERROR_CANNOT_CREATE_ASP_FILE, false);
                }
                throw new TORVODEXException(Resources.Strings.ERROR_CANNOT_EXPORT_REPORT_TO_XML, false);
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new ExportToExcelFailedException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw new ExportToExcelFailedException(ex.Message);
            }
        }

        /// <summary>
        /// Spaces become '+', '²' and '³' become digits, and the listed symbols are removed.
        /// Characters not listed, such as letters, '-' and '_', are kept. "Sales Q1, West" becomes
        /// "Sales+Q1+West".
        /// </summary>
        private string ReplaceSomeChars(string s)
        {
            string sTemp = s;
            sTemp = sTemp.Replace(" ", "+").Replace("§", "").Replace("$", "").Replace("%", "").
                Replace("&", "").Replace(";", "");
            sTemp = sTemp.Replace(",", "").Replace(".", "").Replace("#", "").Replace("'", "").
                Replace("*", "").Replace("ß", "");
            sTemp = sTemp.Replace("@", "").Replace("€", "").Replace("²", "2").Replace("³", "3").
                Replace("{", "").Replace("}", "");
            sTemp = sTemp.Replace("[", "").Replace("]", "").Replace("´", "").Replace("`", "");
            sTemp = sTemp.Replace("|", "").Replace("µ", "").Replace("~", "").Replace("°", "").
                Replace("^", "");
            return sTemp;
        }

        /// <summary>
        /// Overwrites the file using UTF-8 with a byte-order mark. Returns false, after logging,
        /// when the file cannot be opened or written, and the writer is closed in either case once
        /// opened.
        /// </summary>
        private bool CreateFile(string FileName, string Content)
        {
            StreamWriter saveFile = null;
            try
            {
                saveFile = new StreamWriter(FileName, false, System.Text.Encoding.UTF8);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                return false;
            }
            try
            {
                saveFile.Write(Content);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                return false;
            }
            finally
            {
                saveFile.Close();
            }
            return true;
        }
        #endregion Copy file with Report Content ...

        private string[] GetAdditionalLogonParametersFromRequest(HttpRequest request)
        {
            string value = null;
            // find out how number the last hidden field is
            SortedList<int, string> hiddenFields = new SortedList<int, string>();
            // Checks logonParameter1 to logonParameter20. The values found come back in index
            // order with gaps closed, so parameters 1 and 3 give a two-item array. With none
            // present the result is null.
            for (int i = 1; i <= 20; i++)
            {
                value = GetKeys(request, "logonParameter" + i.ToString());
                if (value != null && !hiddenFields.ContainsKey(i))
                {
                    hiddenFields.Add(i, value);
                }
            }

            if (hiddenFields.Values.Count == 0)
            {
                return null;
            }

            // transform SortedList to string[]
            string[] result = new string[hiddenFields.Values.Count];
            for (int i = 0; i < hiddenFields.Values.Count; i++)
            {
                result[i] = hiddenFields.Values[i];
            }
            return result;
        }

        /// <summary>
        /// The lock keeps concurrent logins from losing increments to the shared counter.
        /// </summary>
        public static void IncrementSessionCount()
        {
            lock (s_refSessionCountLock)
            {
                ++m_SessionCount;
                Log.WriteDebug("TORVODEXConnector.m_SessionCount is incremented to " + m_SessionCount.ToString());
            }
        }

        /// <summary>
        /// Never goes below zero; a decrement at zero does nothing and logs nothing.
        /// </summary>
        public static void DecrementSessionCount()
        {
            lock (s_refSessionCountLock)
            {
                if (m_SessionCount > 0)
                {
                    --m_SessionCount;
                    Log.WriteDebug("TORVODEXConnector.m_SessionCount is decremented to " + m_SessionCount.ToString());
                }
            }
        }

        /// <summary>
        /// Empty or null input leaves start report and tree flag unchanged, because the empty
        /// document has no nodes. Only XmlException is turned into TORVODEXException. A show_tree
        /// value other than true or false, such as "1", throws FormatException, which passes
        /// through.
        /// </summary>
        public void setStartUpValues(string sSettingsXml)
        {
            try
            {
                m_Xml_CurrentResult = new XmlDocument();
                m_Xml_CurrentResult.XmlResolver = null;

                if (sSettingsXml != null && sSettingsXml.Length > 0)
                {
                    m_Xml_CurrentResult.LoadXml(sSettingsXml);
                }

                XmlNode node = m_Xml_CurrentResult.SelectSingleNode("//start_report");

                if (node != null && node.InnerText.Length > 0)
                {
                    m_StartReport = node.InnerText;
                    // Only the last 36 characters are kept, so for 40 characters of text the first
                    // 4 are dropped.
                    if (m_StartReport.Length > 36)
                    {
                        m_StartReport = m_StartReport.Substring(m_StartReport.Length - 36, 36);
                    }
                }
                node = m_Xml_CurrentResult.SelectSingleNode("//show_tree");
                if (node != null && node.InnerText.Length > 0)
                {
                    showTree = Convert.ToBoolean(node.InnerText);
                }
                m_Xml_CurrentResult = null;
            }
            catch (XmlException ex)
            {
                Log.WriteDebug(ex);
                m_Xml_CurrentResult = null;
                throw new TORVODEXException(ex.ToString());
            }
        }

        /// <summary>
        /// The user agent "Mozilla/4.0 (compatible; MSIE 5.01; Windows NT 5.0)" yields "MSIE
        /// 5.01;", and replacing spaces gives "MSIE;5.01;". The listed older agents get fixed tags,
        /// and every other agent gets "NS;5;". An empty agent returns "" without marking the type
        /// as known.
        /// </summary>
        private string getBrowserType(NameValueCollection serverVariables)
        {
            try
            {
                // HTTP_USER_AGENT: Mozilla/4.0 (compatible; MSIE 5.01; Windows NT 5.0)
                // BrowserType = "MSIE;5.0;"
                string r = serverVariables.Get("HTTP_USER_AGENT");
                if (string.IsNullOrEmpty(r))
                {
                    return string.Empty;
                }
                int pos = r.ToUpper().LastIndexOf("MSIE");
                if (pos >= 0)
                { // Internet Explorer
                    // Takes the text from "MSIE" up to and including the next ';'. Without a later
                    // ';' the length is negative, and Substring throws; the exception is logged
                    // and rethrown.
                    r = r.Substring(pos, r.IndexOf(";", pos) - pos + 1);
                    r = r.Replace(" ", ";");
                }
                else if (r.IndexOf("Mozilla/4.7") >= 0)
                { // Netscape Communicator 4.7x
                    r = "NS;4;";
                }
                else if (r.IndexOf("Netscape6") >= 0)
                {  // Netscape 6.x
                    r = "NS;6;";
                }
                else if (r.IndexOf("Netscape/7") >= 0)
                { // Netscape 7.x
                    r = "NS;7;";
                }
                else if (r.IndexOf("Opera/6.") >= 0)
                { // Opera 6.x
                    r = "OP;6;";
                }
                else
                {  // Others -> always as Netscape
                    r = "NS;5;";
                }
                m_browserTypeInitialized = true;
                return r;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// "C:\\site\\app\\" becomes "C:/site/app/", to which the constructor appends "temp". A
        /// missing variable makes Regex.Replace throw; that is logged and rethrown.
        /// </summary>
        private string getRealPath(NameValueCollection serverVariables)
        {
            try
            {
                // server variable: APPL_PHYSICAL_PATH = d:\inetpub\ftproot\TORVODEX\Release\
                return Regex.Replace(serverVariables.Get("APPL_PHYSICAL_PATH"), @"\\", "/");
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Takes the metabase path after "/ROOT", ignoring case, and makes sure it ends in '/'.
        /// "/LM/W3SVC/1/ROOT/app" gives "/app/", and a path ending at "/ROOT" gives "/". The code
        /// expects the variable and the segment to be present.
        /// </summary>
        private string getWebPath(NameValueCollection serverVariables)
        {
            string APPL_MD_PATH = serverVariables["APPL_MD_PATH"];
            // default on IIS: /LM/W3SVC/1/root/TORVODEX/
            // remote access:   /LM/W3SVC/1/root/onVision/
            int index = APPL_MD_PATH.IndexOf("/ROOT", StringComparison.InvariantCultureIgnoreCase);
            string path = APPL_MD_PATH.Substring(index + 5);
            // terminate path with / if not already done
            if (path.Length == 0 || path[path.Length - 1] != '/')
            {
                path += '/';
            }

            return path;
        }

        /// <summary>
        /// Fills the known child nodes by name and skips all others. Each job_number node uses up
        /// one job number.
        /// </summary>
        private void setDefaultValues(XmlNode rootNode)
        {
            try
            {
                XmlNodeList nodes = rootNode.ChildNodes;
                for (int i = 0; i < nodes.Count; i++)
                {
                    string name = nodes.Item(i).Name;
                    switch (name)
                    {
                        case "session_key":
                            nodes.Item(i).InnerText = m_SessionID;
                            break;
                        case "repository":
                            nodes.Item(i).InnerText = m_Repository;
                            break;
                        case "user":
                            nodes.Item(i).InnerText = m_User;
                            break;
                        case "job_number":
                            nodes.Item(i).InnerText = Convert.ToString(m_Job_Number++);
                            break;
                        case "ignore_cache":
                            nodes.Item(i).InnerText = "0";
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Same as setDefaultValues, and it also fills the project and report catalog names.
        /// </summary>
        private void setDefaultValuesSpecial(XmlNode rootNode)
        {
            try
            {
                XmlNodeList nodes = rootNode.ChildNodes;
                for (int i = 0; i < nodes.Count; i++)
                {
                    string name = nodes.Item(i).Name;
                    switch (name)
                    {
                        case "session_key":
                            nodes.Item(i).InnerText = m_SessionID;
                            break;
                        case "repository":
                            nodes.Item(i).InnerText = m_Repository;
                            break;
                        case "project_name":
                            nodes.Item(i).InnerText = m_ProjectName;
                            break;
                        case "report_catalog_name":
                            nodes.Item(i).InnerText = m_ReportCatalogName;
                            break;
                        case "user":
                            nodes.Item(i).InnerText = m_User;
                            break;
                        case "job_number":
                            nodes.Item(i).InnerText = Convert.ToString(m_Job_Number++);
                            break;
                        case "ignore_cache":
                            nodes.Item(i).InnerText = "0";
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// 14:30:05.123 gives "143005123". The value repeats every day and within the same
        /// millisecond, so file names built from it are unique only together with session and
        /// instance.
        /// </summary>
        public string getTimeStamp()
        {
            try
            {
                // hh:mm:ss.mmm
                return DateTime.Now.ToString("HHmmssfff");
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        private string mapReportNameToGUID(string theReportName, string InstanceId)
        {
            return theReportName;
        }

        /// <summary>
        /// GetDatabasesCommand and GetFailedConnectionsCommand receive this name, which is empty
        /// unless NT authentication is used.
        /// </summary>
        internal string getUserName()
        {
            // in case that no NT Authentication is used, the user-name will be retrieved on the logoin-page
            if (this.useNTAuthentication)
            {
                return m_DisplayUser;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Reads the wrapper from session state; a session without one makes the property access
        /// throw.
        /// </summary>
        public bool isMISOVWEBAlive()
        {
            MISOVWEBWrapper mowaym = System.Web.HttpContext.Current.Session["MISOVWEBWrapper"] as MISOVWEBWrapper;
            return mowaym.IsMISOVWEBAlive;
        }

        /// <summary>
        /// Returns the text of every attribute element in the result, in document order.
        /// </summary>
        public ArrayList GetPickListAttributes(string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.GetPickListAttributesCommand cmd = new Torvodex.onVision.WebServices.Commands.GetPickListAttributesCommand();
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResultList(XmlCommandResult, "attribute");
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Returns one PickListItem per element in the result; see the parser without a tag
        /// argument.
        /// </summary>
        public ArrayList GetPickListAllElements(string ButtonName, string ListDefinition, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListGetAllElementsCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListGetAllElementsCommand(ButtonName, ListDefinition);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResultList(XmlCommandResult);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Expands one element by name and returns the elements the backend sends back, parsed like
        /// the full list.
        /// </summary>
        public ArrayList ExpandPickListElementByName(string ButtonName, string ElementName, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListExpandElementByNameCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListExpandElementByNameCommand(ButtonName, ElementName);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResultList(XmlCommandResult);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Returns the backend's result flag; false when the reply has no result element.
        /// </summary>
        public bool CollapsePickListElementByName(string ButtonName, string ElementName, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListCollapseElementByNameCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListCollapseElementByNameCommand(ButtonName, ElementName);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResult(XmlCommandResult);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        public bool SelectPickListElementByName(string ButtonName, string ElementName, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListSelectElementByNameCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListSelectElementByNameCommand(ButtonName, ElementName);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResult(XmlCommandResult);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        public bool UnselectPickListElementByName(string ButtonName, string ElementName, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListDeSelectElementByNameCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListDeSelectElementByNameCommand(ButtonName, ElementName);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResult(XmlCommandResult);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        public bool SelectPickListAll(string ButtonName, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListSelectAllCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListSelectAllCommand(ButtonName);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResult(XmlCommandResult);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        public bool UnselectPickListAll(string ButtonName, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListDeSelectAllCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListDeSelectAllCommand(ButtonName);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResult(XmlCommandResult);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// The backend receives Ascending as "True" or "False" and SortBy as a decimal string.
        /// </summary>
        public bool SortPickList(string ButtonName, bool Ascending, long SortBy, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListSortCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListSortCommand(ButtonName, Ascending.ToString(), SortBy.ToString());
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResult(XmlCommandResult);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Returns the text of every element node in the search result.
        /// </summary>
        public ArrayList SearchPickList(string ButtonName, string Pattern, long SearchBy, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListSearchCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListSearchCommand(ButtonName, Pattern, SearchBy.ToString());
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                HandleExecuteCommandResult(cmd);

                return this.GetPickListManagerCommandResultList(XmlCommandResult, "element");
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Writes the returned page as the new current report file before the status type is read.
        /// The result is true for a Success or onVisionInfo type, and LastErrorText receives any
        /// onVisionInfo text.
        /// </summary>
        public bool SetPickedElementsIntoList(string ButtonName, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListSetPickedElementsInToListCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListSetPickedElementsInToListCommand(ButtonName);
                cmd.InstanceId = InstanceId;

                string XmlCommandResult = string.Empty;
                cmd.Execute(out XmlCommandResult);
                string XmlResult = HandleExecuteCommandResult(cmd);
                this.CurrentReportFileName = this.WriteHtmlIntoFile(XmlCommandResult, InstanceId);

                return this.GetPickListManagerCommandResultType(XmlResult);
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new SetPickedElementsIntoListFailedException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Returns true once the backend accepts the cancel. Backend errors become
        /// CancelPickListFailedException.
        /// </summary>
        public bool CancelPickListManager(string ButtonName, string InstanceId)
        {
            try
            {
                Torvodex.onVision.WebServices.Commands.PickListCancelCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListCancelCommand(ButtonName);
                cmd.InstanceId = InstanceId;

                cmd.Execute();
                HandleExecuteCommandResult(cmd);

                return true;
            }
            catch (TORVODEXException ex)
            {
                Log.WriteDebug(ex);
                throw new CancelPickListFailedException(ex.getUserMessage());
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Reads until the first result element and converts its text; only "true" or "false", in
        /// any case, convert without an exception. Without that element the result is false.
        /// </summary>
        private bool GetPickListManagerCommandResult(string xmlFragment)
        {
            XmlTextReader reader = this.GetXmlTextReader(xmlFragment);

            bool result = false;
            while (reader.Read())
            {
                if (reader.Name.Equals("result"))
                {
                    result = Convert.ToBoolean(reader.ReadString());
                    break;
                }
            }
            reader.Close();
            return result;
        }

        /// <summary>
        /// Stops at the first type of Success or onVisionInfo, ignoring case, with true.
        /// onVisionInfo text met before that point is joined into LastErrorText, which is
        /// overwritten and ends up empty when there is none.
        /// </summary>
        private bool GetPickListManagerCommandResultType(string xmlFragment)
        {
            XmlTextReader reader = this.GetXmlTextReader(xmlFragment);

            bool result = false;
            string info = string.Empty;
            while (reader.Read())
            {
                if (reader.Name.Equals("type"))
                {
                    string type = reader.ReadString();

                    if (string.Compare(type, "Success", true) == 0)
                    {
                        result = true;
                        break;
                    }
                    else if (string.Compare(type, "onVisionInfo", true) == 0)
                    {
                        result = true;
                        break;
                    }

                    continue;
                }

                if (reader.Name.Equals("onVisionInfo"))
                {
                    info += reader.ReadString();
                }
            }
            reader.Close();
            this.m_LastErrorText = info;
            return result;
        }

        /// <summary>
        /// Depends on each element's children arriving in this exact order, one Read per child:
        /// display name, unique name, three attributes, level, flag, selected, index and parent
        /// index. A selected value of "1" gives true and "0" gives false. Items always start
        /// collapsed.
        /// </summary>
        private ArrayList GetPickListManagerCommandResultList(string xmlFragment)
        {
            XmlTextReader reader = this.GetXmlTextReader(xmlFragment);

            ArrayList list = new ArrayList();
            list.Clear();

            while (reader.Read())
            {
                if (reader.Name.Equals("element"))
                {
                    reader.Read();
                    if (reader.Name.Equals("display_name"))
                    {
                        PickListItem item = new PickListItem(reader.ReadString());
                        reader.Read();
                        item.UniqueName = reader.ReadString();
                        reader.Read();
                        item.Attribut1 = reader.ReadString();
                        reader.Read();
                        item.Attribut2 = reader.ReadString();
                        reader.Read();
                        item.Attribut3 = reader.ReadString();
                        reader.Read();
                        item.Level = Convert.ToInt32(reader.ReadString());
                        reader.Read();
                        item.Flag = Convert.ToInt32(reader.ReadString());
                        reader.Read();
                        item.Selected = Convert.ToBoolean(Convert.ToInt32(reader.ReadString()));
                        reader.Read();
                        item.Index = Convert.ToInt32(reader.ReadString());
                        reader.Read();
                        item.ParentIndex = Convert.ToInt32(reader.ReadString());
                        item.Expanded = false;
                        list.Add(item);
                    }
                    reader.Read();
                }
            }
            reader.Close();
            return list;
        }

        /// <summary>
        /// Collects the text of every element with the given tag, in document order.
        /// </summary>
        private ArrayList GetPickListManagerCommandResultList(string xmlFragment, string xmlTagName)
        {
            XmlTextReader reader = this.GetXmlTextReader(xmlFragment);

            ArrayList list = new ArrayList();
            list.Clear();

            while (reader.Read())
            {
                if (reader.Name.Equals(xmlTagName))
                {
                    list.Add(reader.ReadString());
                }
            }
            reader.Close();
            return list;
        }

        /// <summary>
        /// Reads the text as an element fragment, so several top-level elements without a single
        /// root are accepted. Each call gets a fresh name table.
        /// </summary>
        private XmlTextReader GetXmlTextReader(string xmlFragment)
        {
            NameTable nt = new NameTable();
            XmlNamespaceManager nsmgr = new XmlNamespaceManager(nt);
            XmlParserContext context = new XmlParserContext(nt, nsmgr, string.Empty, XmlSpace.None);
            return new XmlTextReader(xmlFragment, XmlNodeType.Element, context);
        }

        /// <summary>
        /// Writes the returned page as the current report file and returns its name. A write
        /// failure becomes TORVODEXException and is not logged here.
        /// </summary>
        public string PickListMemberChange(string CellId, string Index, string InstanceId)
        {
            Torvodex.onVision.WebServices.Commands.PickListMemberChangeCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListMemberChangeCommand(CellId, Index);
            cmd.InstanceId = InstanceId;

            string html_filename = string.Empty;
            string XmlCommandResult = string.Empty;

            cmd.Execute(out XmlCommandResult);
            HandleExecuteCommandResult(cmd);

            try
            {
                html_filename = this.WriteHtmlIntoFile(XmlCommandResult, InstanceId);
                this.CurrentReportFileName = html_filename;
            }
            catch (Exception ex)
            {
                throw new TORVODEXException(ex.ToString());
            }

            return html_filename;
        }

        /// <summary>
        /// Expects the backend to leave "&lt;session&gt;_&lt;instance&gt;_expand.htm" in the
        /// working folder, and renames it to include a timestamp, for example
        /// "abc_1_143005123_expand.htm". A missing source file, or an existing target, makes
        /// File.Move throw, which is reported as TORVODEXException.
        /// </summary>
        public string PickListMemberExpand(string CellId, string Index, string InstanceId)
        {
            Torvodex.onVision.WebServices.Commands.PickListMemberExpandCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListMemberExpandCommand(CellId, Index);
            cmd.InstanceId = InstanceId;

            string html_filename = string.Empty;

            cmd.Execute();
            HandleExecuteCommandResult(cmd);

            try
            {
                html_filename = this.m_SessionID + "_" + InstanceId + "_" + this.getTimeStamp() + "_expand.htm";
                File.Move(m_WorkingFolderPath + "/" + this.m_SessionID + "_" + InstanceId + "_expand.htm", m_WorkingFolderPath + "/" + html_filename);
            }
            catch (Exception ex)
            {
                throw new TORVODEXException(ex.ToString());
            }

            return html_filename;
        }

        /// <summary>
        /// Only runs the collapse command; no file is written and nothing is returned.
        /// </summary>
        public void PickListMemberCollapse(string CellId, string Index, string InstanceId)
        {
            Torvodex.onVision.WebServices.Commands.PickListMemberCollapseCommand cmd = new Torvodex.onVision.WebServices.Commands.PickListMemberCollapseCommand(CellId, Index);
            cmd.InstanceId = InstanceId;
            cmd.Execute();
            HandleExecuteCommandResult(cmd);
        }

        #region COSWrapper.cs Code ...

        /// <summary>
        /// Returns the names of all registrations, sorted with the default comparer.
        /// </summary>
        private ArrayList GetRepositories(COSWrapper cosWrapper)
        {
            try
            {
                ArrayList repositories = new ArrayList();
                repositories.Clear();

                var repositoryRegistrations = cosWrapper.CosConfiguration.Registrations;
                foreach (var registration in repositoryRegistrations)
                {
                    repositories.Add(registration.Name);
                }

                repositories.Sort();
                return repositories;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Reads the projects visible to the credentials already set on the wrapper, so SetCosData
        /// has to run first. Returns the first project whose name matches ignoring case, or null.
        /// </summary>
        private CosProject getProjectByName(string theRepository, string theUserName, string thePassword, string theProviderGuid,
            string theProjectName, COSWrapper theCosWrapper)
        {
            try
            {
                List<CosProject> projects;

                try
                {
                    projects = theCosWrapper.getCosProjects().CosProjects;
                }
                catch (TORVODEXException ex)
                {
                    Log.WriteDebug(ex);
                    throw new TORVODEXException(ex.Message, true);
                }

                foreach (CosProject theProject in projects)
                {
                    if (String.Compare(theProject.Name.ToLower(), theProjectName.ToLower(), true) == 0)
                    {
                        return theProject;
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Returns the ID of the first reporting whose name matches ignoring case, or "" when none
        /// matches.
        /// </summary>
        private String getReportCatalogGuid(Project theProject, string theReportCatalogName)
        {
            try
            {
                foreach (Reporting theReportCatalog in theProject.Reportings)
                {
                    if (String.Compare(theReportCatalog.Name.ToLower(), theReportCatalogName.ToLower(), true) == 0)
                    {
                        return theReportCatalog.ID.ToString();
                    }
                }
                return "";
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Returns the ID of the first catalog in the project whose name matches ignoring case. The
        /// "" returned when none matches makes ExecuteLoginForDirectLink fail with its
        /// wrong-catalog error.
        /// </summary>
        private String GetReportCatalogGuidByProjectGuid(String sProjectName, String sProjectGuid, String sReportCatalogName, COSWrapper oCosWrapper)
        {
            try
            {
                List<CosReportCatalog> theReportCatalogs = oCosWrapper.getCosReportCatalogsByProjectGuid(sProjectName, sProjectGuid);
                foreach (CosReportCatalog theReportCatalog in theReportCatalogs)
                {
                    if (String.Compare(theReportCatalog.Name, sReportCatalogName, true) == 0)
                    {
                        return theReportCatalog.ID.ToString();
                    }
                }
                return "";
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// The repository's own providers win, matched by name ignoring case. If none matches,
        /// three names get fixed strings and any other name gets the last fixed string, which then
        /// becomes the provider GUID.
        /// </summary>
        private String getAuthenticationSystemGuid(string myRepository, string myProvider, COSWrapper theCosWrapper)
        {
            try
            {
                Dorveren.BI.Repository.Sso.ISsoProviderInformations Providers = theCosWrapper.getSsoProvider(myRepository);
                foreach (Dorveren.BI.Repository.Sso.ISsoProviderInformation Provider in Providers)
                {
                    if (string.Compare(Provider.Name, myProvider, true) == 0)
                    {
                        return Provider.ProviderType.ToString();
                    }
                }

                // the repository does not provide it anymore - so we use the hard-coded value 
                // from the interop.com dll located ../common/external/repository
                if (string.Compare(myProvider, "BPA", true) == 0)
                {
                    return "4e2cdc96-3bd0-4825-adc1-98995d2e95e3";
                }

                else
                if (string.Compare(myProvider, "Dorveren", true) == 0)
                {
                    return "0BAB2C5B-5054-4686-8B80-84474B7B76E5";
                }

                else if (string.Compare(myProvider, "DorverenFs", true) == 0)
                {
                    return "43A11889-6723-4AFB-A448-CF65668D98DA";
                }

                return "00000000-0000-0000-0000-000000000000";
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        #endregion COSWrapper.cs Code ...

        /// <summary>
        /// A CL code wins over the session LCID. Listed codes map to a number, so "de" gives
        /// CultureInfo(1031). Other names are passed to CultureInfo as given, with user overrides.
        /// Codes are matched case-sensitively, so "DE" takes the by-name path. An invalid name
        /// falls back to the session LCID and logs an info entry.
        /// </summary>
        public System.Globalization.CultureInfo setRegionalSettings(int iSessionLCID, string sSessionLCID)
        {
            System.Globalization.CultureInfo CIses = null;

            try
            {
                if (sSessionLCID != null)
                {
                    int LCID = 0;
                    switch (sSessionLCID)
                    {
                        case "ar-sa": LCID = 1025; break;
                        case "bg": LCID = 1026; break;
                        case "ca": LCID = 1027; break;
                        case "zh-tw": LCID = 1028; break;
                        case "cs": LCID = 1029; break;
                        case "da": LCID = 1030; break;
                        case "de": LCID = 1031; break;
                        case "el": LCID = 1032; break;
                        case "en":
                        case "en-us":
                            LCID = 1033; break;
                        case "fi": LCID = 1035; break;
                        case "fr": LCID = 1036; break;
                        case "he": LCID = 1037; break;
                        case "hu": LCID = 1038; break;
                        case "it": LCID = 1040; break;
                        case "ja": LCID = 1041; break;
                        case "ko": LCID = 1042; break;
                        case "nl": LCID = 1043; break;
                        case "no": LCID = 1044; break;
                        case "pl": LCID = 1045; break;
                        case "pt-br": LCID = 1046; break;
                        case "ro": LCID = 1048; break;
                        case "ru": LCID = 1049; break;
                        case "hr": LCID = 1050; break;
                        case "sk": LCID = 1051; break;
                        case "sv": LCID = 1053; break;
                        case "th": LCID = 1054; break;
                        case "tr": LCID = 1055; break;
                        case "uk": LCID = 1058; break;
                        case "sl": LCID = 1060; break;
                        case "et": LCID = 1061; break;
                        case "lv": LCID = 1062; break;
                        case "lt": LCID = 1063; break;
                        case "eu": LCID = 1069; break;
                        case "zh-cn": LCID = 2052; break;
                        case "pt": LCID = 2070; break;
                        case "sr": LCID = 2074; break;
                        case "es": LCID = 3082; break;
                    }
                    if (LCID > 0)
                    {
                        CIses = new System.Globalization.CultureInfo(LCID);
                    }
                    else
                        CIses = new System.Globalization.CultureInfo(sSessionLCID, true);
                }
                else
                {
                    CIses = new System.Globalization.CultureInfo(iSessionLCID);
                }
            }
            catch (Exception)
            {
                // This fallback has no further catch, so an invalid session LCID throws to the
                // caller.
                CIses = new System.Globalization.CultureInfo(iSessionLCID);
                Log.WriteInfo(Torvodex.onVision.WebServices.LogIDs.Exception);
            }
            return CIses;
        }

        /// <summary>
        /// Sends a keep-alive only after makeContextUrl has succeeded, and it is silent before
        /// login or after logout.
        /// </summary>
        public void keepSessionCommand()
        {
            if (this.isExeStarted)
            {
                Torvodex.onVision.WebServices.Commands.KeepAliveCommand keepAlive = new Torvodex.onVision.WebServices.Commands.KeepAliveCommand();
                keepAlive.Execute();
            }
        }
    }
        #endregion Main Class TORVODEXConnector

}
