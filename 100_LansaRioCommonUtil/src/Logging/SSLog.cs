/*
 * Wraps log4net in a logger per category type, with all of its setup shared by the process through
 * static fields. The first constructor call takes a lock, picks the log directory and reads the
 * application element of an XML file named after the running process. That element either hands
 * logging to a separate log4net XML file (ADV) or builds a private Hierarchy with console and
 * size-rolled file appenders. If the file cannot be processed, a level read from the registry is
 * used instead. In Basic mode a FileSystemWatcher and a one-shot timer reload the file shortly
 * after it changes. Setup failures go to the debug output and leave the instance's logger null, so
 * every logging call on that instance does nothing.
 */
using System;
using System.Collections;
using System.IO;
using System.Diagnostics;
using System.Reflection;
using System.Security;
using System.Security.Permissions;
using System.Text.RegularExpressions;
using System.Threading;
using System.Text;
using System.Xml;
using log4net;
using log4net.Appender;
using log4net.Config;
using log4net.Core;
using log4net.Layout;
using log4net.Repository;
using log4net.Repository.Hierarchy;

namespace LansaRio.Common.Util.Logging
{
    /// <summary>
    /// Instances share all configuration through static fields and differ only in their category
    /// and logger, so configuring through one instance changes logging for every instance.
    /// </summary>
    public class SSLog : ISSLog
    {
        #region Constants used for Log4NET

        /// <summary>
        /// Name of the Off level. It is the default both for the registry logging level and for the
        /// console switch, where only the exact value ON enables the console appender.
        /// </summary>
        private const string LEVEL_OFF = "OFF";
        /// <summary>
        /// Relative store path that DefaultLogPath appends to the common application data folder,
        /// after turning its backslashes into the platform separator.
        /// </summary>
        private const string LOGSTORE_PATH = @"Dorveren\Logs\RalbeTec";
        /// <summary>
        /// Appended to the name derived from the process to form the config file name looked for in
        /// the application base directory; for example, application Orders reads Orders.SU.Config.
        /// </summary>
        private const string CONFIG_SUFFIX = ".SU.Config";
        /// <summary>
        /// XPath that finds the first application element anywhere in the config file; only that
        /// one element is read.
        /// </summary>
        private const string APPLICATION_NODE = "//application";
        private const string NAME_KEY = "name";
        private const string PACKAGE_KEY = "package";
        private const string MULTI_PROCESS = "multiprocess";
        private const string LOGGING_LEVEL_KEY = "level";
        /// <summary>
        /// Attribute holding the path of the separate log4net config file, read only when the level
        /// attribute is exactly ADV.
        /// </summary>
        private const string ADVANCED_FILE_KEY = "advfilename";
        private const string DEFAULT_APPLICATION = "default";
        private const string ADVANCED_LOGGING_NAME = "ADV";
        /// <summary>
        /// Size in bytes at which the rolling file appender starts a new file; together with
        /// MAX_FILES, at most ten backups are kept beside the active log.
        /// </summary>
        private const long MAX_FILE_SIZE = 2000000;
        private const int MAX_FILES = 10;
        /// <summary>
        /// Delay in milliseconds between a change seen on the config file and its reload; each new
        /// event restarts this delay.
        /// </summary>
        private const int TIMEOUT_MILLIS = 500;

        /// <summary>
        /// The default layout pattern for all standard appenders
        /// </summary>
        private const string LAYOUT_PATTERN = @"%-7level %date{ISO8601} [%-10thread] [%-50.50logger] : %message%newline";
        #endregion

        #region Constants used to access the Registry

        /// <summary>
        /// Registry key under which the level and console settings are read through RegistryUtil.
        /// </summary>
        private const string s_subKey = @"SOFTWARE\LansaRio\Logging";
        private const string s_loggingLevelKey = "LOGGING_LEVEL";
        private const string s_consoleAppenderKey = "CONSOLE_LOG";
        #endregion

        #region Fields

        /// <summary>
        /// Guards the configuration done by the constructor, InitialiseLogger, EnableLogging and
        /// DisableLogging.
        /// </summary>
        static object s_syncRoot = new Object();

        /// <summary>
        /// Cache for DefaultLogPath, filled on first read and reused after.
        /// </summary>
        private static string _defaultLogPath = null;
        /// <summary>
        /// Null when setup failed; every logging method and Is*Enabled property checks it and then
        /// does nothing or returns false.
        /// </summary>
        private ILogger _logger;
        private Type _category;
        /// <summary>
        /// Set once the first configuration pass returns, whether or not a config file was found,
        /// so later constructors go straight to fetching their logger.
        /// </summary>
        private static bool s_configured;

        private static string s_application;
        /// <summary>
        /// When true, the process id is added to the log file name so that processes sharing one
        /// config write separate files.
        /// </summary>
        private static bool s_multiProcess;
        /// <summary>
        /// Decides s_multiProcess only when the config file has no multiprocess attribute.
        /// </summary>
        private static bool s_isWebGarden;
        private static string s_logPath;
        /// <summary>
        /// When true, the time of appender setup is added to the log file name. The value is kept
        /// if a later config file omits the timestamp attribute.
        /// </summary>
        private static bool _timestampFilename = false;
        private static string s_configurationFileName;
        /// <summary>
        /// Set only when a config file has been parsed to the end; while it is false, the finally
        /// block falls back to the registry level.
        /// </summary>
        private static bool s_isValidConfigFile;

        /// <summary>
        /// Root level of the Basic hierarchy; at Off no appenders are added.
        /// </summary>
        private static log4net.Core.Level s_loggingLevel = log4net.Core.Level.Off;
        private static string _consoleAppenderValue = LEVEL_OFF;
        /// <summary>
        /// Basic uses the private s_hierarchy; Advanced uses log4net's default repository,
        /// configured from a separate XML file.
        /// </summary>
        private static LoggingMode s_logMode;
        private static string s_package;
        /// <summary>
        /// Private log4net repository used in Basic mode, created once and reused on every rebuild.
        /// </summary>
        private static Hierarchy s_hierarchy;
        private static FileSystemWatcher s_fileWatcher;
        /// <summary>
        /// One-shot timer that runs the reload; it is created disabled and armed only by the
        /// watcher events.
        /// </summary>
        private static Timer s_timer;

        private enum LoggingMode
        {
            Basic,
            Advanced
        }

        #endregion

        #region Wrapped WIN32 Functions
        /// <summary>
        /// Native debug-output call, used only by Trace(string) and only on Windows.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        extern static public void OutputDebugString(string msg);

        #endregion

        #region Constructors

        /// <summary>
        /// Same as the two-argument form with isWebGarden false.
        /// </summary>
        public SSLog(Type type)
            : this(type, false)
        {
        }

        /// <summary>
        /// Runs the shared configuration once per process through a check, a lock and a second
        /// check, then fetches this instance's logger.
        /// </summary>
        public SSLog(Type type, bool isWebGarden)
        {
            try
            {
                // Stored on every construction, so a later reload sees the value from the most
                // recent constructor.
                s_isWebGarden = isWebGarden;
                _category = type;
                if (!s_configured)
                {
                    lock (s_syncRoot)
                    {
                        if (!s_configured)
                        {
                            // Basic is the starting mode; only a successful ADV setup changes it.
                            s_logMode = LoggingMode.Basic;
                            // The log path must be set before the config is processed, because
                            // InitialiseLog4NET builds file names from it.
                            InitialiseApplicationLogPath();                        
                            LoadAndProcessConfigFile();
                            s_configured = true;
                        }
                    }
                }

                // Advanced mode takes the logger from log4net's default repository, where the ADV
                // file set up the appenders. Basic mode takes it from the private hierarchy by the
                // type's full name, so loggers follow the namespace tree.
                if (s_logMode == LoggingMode.Advanced)
                {
                    _logger = LogManager.GetLogger(_category).Logger;
                }
                else
                {
                    _logger = s_hierarchy.GetLogger(_category.FullName);
                }

            }
            catch (Exception ex)
            {
                // A null logger makes this instance a no-op, so a logging setup failure does not
                // fail the caller.
                _logger = null;
                StringBuilder builder = new StringBuilder();
                builder.AppendFormat("Exception caught initialising logging for '{0}' : {1} --> Stack : {2}", type.FullName, ex.Message, ex.StackTrace);
                SSLog.Trace(builder.ToString());
            }
        }

        /// <summary>
        /// Writes setup diagnostics outside log4net, since these messages report failures in
        /// log4net's own setup.
        /// </summary>
        private static void Trace(string msg)
        {
            // kernel32 is Windows-only: elsewhere the message goes to the trace listeners.
            if (Environment.OSVersion.Platform != PlatformID.Win32NT)
            {
                System.Diagnostics.Trace.WriteLine(msg);
                return;
            }

            // The native call needs unmanaged-code permission, so that permission is asserted just
            // around the call and reverted after it.
            SecurityPermission sp = new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
            sp.Assert();
            SSLog.OutputDebugString(msg);
            SecurityPermission.RevertAssert();
        }
        #endregion

        #region Configuration

        /// <summary>
        /// Reconfigures from an explicit config file path instead of the name derived from the
        /// process. Unlike the constructor, it runs even when configuration has already happened,
        /// and it refetches only this instance's logger.
        /// </summary>
        public void InitialiseLogger(string fileName)
        {
            try
            {
                lock (s_syncRoot)
                {
                    InitialiseApplicationLogPath();
                    LoadAndProcessConfigFile(fileName);
                    s_configured = true;
                }

                if (s_logMode == LoggingMode.Advanced)
                {
                    _logger = LogManager.GetLogger(_category).Logger;
                }
                else
                {
                    _logger = s_hierarchy.GetLogger(_category.FullName);
                }
            }
            catch (Exception ex)
            {
                _logger = null;
                StringBuilder builder = new StringBuilder();
                builder.AppendFormat("Exception caught initialising logging : {0} --> Stack : {1}", ex.Message, ex.StackTrace);
                SSLog.Trace(builder.ToString());
            }
        }

        #endregion

        #region Get/Set Accessors
        /// <summary>
        /// A later config load through the parameterless path, or a successful read of the name
        /// attribute, replaces this value.
        /// </summary>
        public static string Application
        {
            set { s_application = value; }
        }

        /// <summary>
        /// Reports the shared Basic-mode root level. After an ADV setup it reads Off, because the
        /// level is reset before parsing and the ADV branch does not set it.
        /// </summary>
        public Level LoggingLevel
        {
            get { return s_loggingLevel; }
        }

        /// <summary>
        /// Changes the level for all instances by rebuilding the private hierarchy. Loggers taken
        /// from log4net's default repository in Advanced mode are not touched.
        /// </summary>
        public void EnableLogging(Level level)
        {
            lock (s_syncRoot)
            {
                s_loggingLevel = level;
                InitialiseLog4NET();
            }
        }

        /// <summary>
        /// Setting Off and rebuilding removes every appender from the private hierarchy's root.
        /// </summary>
        public void DisableLogging()
        {
            lock (s_syncRoot)
            {
                s_loggingLevel = log4net.Core.Level.Off;
                InitialiseLog4NET();
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Logs always go under DefaultLogPath; the config file has no attribute that changes this.
        /// </summary>
        private static void InitialiseApplicationLogPath()
        {
            s_logPath = DefaultLogPath;
        }
        /// <summary>
        /// Initialise the file system watcher and set up events to look for changes 
        /// to the logging config file.
        /// </summary>
        private static void InitialiseFileSystemWatcher()
        {
            // Watches only the config file named after the process in the application base
            // directory, catching edits, size changes, creation, renames and deletion.
            s_fileWatcher = new FileSystemWatcher();
            s_fileWatcher.Path = GetBaseDirectory();
            s_fileWatcher.Filter = s_configurationFileName;
            s_fileWatcher.IncludeSubdirectories = false;
            s_fileWatcher.NotifyFilter = NotifyFilters.FileName | NotifyFilters.Size | NotifyFilters.LastWrite;

            // Each event only arms the timer, so the handlers do no file work on the watcher's
            // thread.
            s_fileWatcher.Changed += new FileSystemEventHandler(SSLog.File_Changed);
            s_fileWatcher.Created += new FileSystemEventHandler(SSLog.File_Created);
            s_fileWatcher.Renamed += new RenamedEventHandler(SSLog.File_Renamed);
            s_fileWatcher.Deleted += new FileSystemEventHandler(SSLog.File_Deleted);
            s_fileWatcher.EnableRaisingEvents = true;

            // A due time and period of -1 create the timer disabled; the File_* handlers arm it
            // for a single run TIMEOUT_MILLIS later.
            s_timer = new Timer(new TimerCallback(SSLog.OnWatchedFileChange), null, -1, -1);

        }

        /// <summary>
        /// Throws when the registry read fails or the value names no Level; the only caller catches
        /// this and uses Off.
        /// </summary>
        private static void ReadLoggingLevelFromRegistry()
        {
            RegistryUtil.SubKey = s_subKey;
            string level = RegistryUtil.Read(s_loggingLevelKey);

            // A missing value means logging is off.
            if (level == null)
            {
                level = LEVEL_OFF;
            }

            // Accepts any public field name of Level, compared without case, such as "debug" or
            // "ALL". An unknown name throws out of this method, and the caller in the finally
            // block catches it and uses Off.
            s_loggingLevel = (log4net.Core.Level)StringToEnum(typeof(log4net.Core.Level), level);
        }


        /// <summary>
        /// Unlike the level read, failures here are caught locally and leave _consoleAppenderValue
        /// at its previous value.
        /// </summary>
        private static void ReadConsoleLoggingEnabledFromRegistry()
        {
            try
            {
                RegistryUtil.SubKey = s_subKey;
                string logToConsole = RegistryUtil.Read(s_consoleAppenderKey);

                if (logToConsole == null)
                {
                    _consoleAppenderValue = LEVEL_OFF;
                }
                else
                {
                    _consoleAppenderValue = logToConsole;
                }
            }
            catch (Exception ex)
            {
                string msg = String.Format("Exception caught attempting to read the Console settings from the registry : {0} --> Stack : {1}",
                     ex.Message, ex.StackTrace);
                Trace(msg);
            }
        }

        /// <summary>
        /// Derives the config file name from the running process and loads that file from the
        /// application base directory. The name is stored so that the watcher and every reload use
        /// the same file.
        /// </summary>
        private static void LoadAndProcessConfigFile()
        {
            s_application = GetAppName();
            s_configurationFileName = s_application + CONFIG_SUFFIX;

            LoadAndProcessConfigFile(GetBaseDirectory(), s_configurationFileName);
        }

        /// <summary>
        /// Asserts read and path-discovery rights only around reading the application base
        /// directory.
        /// </summary>
        private static string GetBaseDirectory()
        {

            FileIOPermission sp = new FileIOPermission(PermissionState.None);
            sp.AllLocalFiles = FileIOPermissionAccess.Read | FileIOPermissionAccess.PathDiscovery;
            sp.Assert();
            string baseDirectory = AppDomain.CurrentDomain.BaseDirectory;

            CodeAccessPermission.RevertAssert();
            return baseDirectory;
        }

        /// <summary>
        /// Splits a full path into directory and file name for the two-argument overload.
        /// </summary>
        private static void LoadAndProcessConfigFile(string filename)
        {
            LoadAndProcessConfigFile(Path.GetDirectoryName(filename), Path.GetFileName(filename));
        }

        /// <summary>
        /// Parses the application element and sets up logging from it. Any failure, such as a
        /// missing file or a missing name or level attribute, is traced, and the finally block then
        /// falls back to the registry level and a Basic hierarchy. Example: name="Orders"
        /// level="Debug" package="Sales" sets Debug and writes logs under a Sales folder.
        /// </summary>
        private static void LoadAndProcessConfigFile(string baseDirectory, string configFilename)
        {

            XmlDocument xmldoc;
            XmlNode appNode;
            string sLogLevel;

            string configurationFile = Path.Combine(baseDirectory, configFilename);
            // Reset first so that a failed parse never keeps the previous level or validity.
            s_loggingLevel = log4net.Core.Level.Off;
            s_isValidConfigFile = false;

            if (configurationFile != null)
            {
                try
                {
                    xmldoc = new XmlDocument();
                    // A null resolver stops the document from loading external entities or DTDs.
                    xmldoc.XmlResolver = null;

                    FileIOPermission sp = new FileIOPermission(PermissionState.None);
                    sp.AllFiles = FileIOPermissionAccess.Read | FileIOPermissionAccess.PathDiscovery;
                    sp.Assert();

                    xmldoc.Load(configurationFile);

                    CodeAccessPermission.RevertAssert();

                    appNode = xmldoc.SelectSingleNode(APPLICATION_NODE);

                    // The name and level attributes are required; a missing one throws here and
                    // sends control to the registry fallback.
                    s_application = appNode.Attributes[NAME_KEY].Value;
                    sLogLevel = appNode.Attributes[LOGGING_LEVEL_KEY].Value;
                    XmlAttribute attPackage = appNode.Attributes[PACKAGE_KEY];
                    // Package is optional; InitialiseLog4NET later replaces null with the
                    // application name.
                    s_package = (attPackage != null) ? attPackage.Value : null;

                    if (appNode.Attributes[MULTI_PROCESS] != null)
                    {
                        // Any value other than true, ignoring case, turns naming by process id
                        // off.
                        s_multiProcess = appNode.Attributes[MULTI_PROCESS].Value.ToLower() == "true";
                    }
                    else
                    {
                        // if this is being used from a web garden or web farm we need to make sure that we 
                        // get unique file names for each web garden/application
                        if (s_isWebGarden)
                        {
                            s_multiProcess = true;
                        }
                        else
                        {
                            s_multiProcess = false;
                        }
                    }

                    XmlAttribute attTimestamp = appNode.Attributes["timestamp"];

                    if (attTimestamp != null)
                        _timestampFilename = attTimestamp.Value.Equals("true", StringComparison.InvariantCultureIgnoreCase);

                    if (sLogLevel == null)
                    {
                        s_loggingLevel = log4net.Core.Level.Off;

                    }

                    if (s_application == null)
                    {
                        s_application = DEFAULT_APPLICATION;
                    }

                    // "ADV" hands configuration to a separate log4net XML file, which may be given
                    // relative to the config directory. In this branch the file watcher and
                    // InitialiseLog4NET are not set up here. If that file is absent, the mode
                    // stays Basic and the registry fallback below builds the hierarchy.
                    if (sLogLevel == ADVANCED_LOGGING_NAME)
                    {
                        string sAdvancedLogFilename = appNode.Attributes[ADVANCED_FILE_KEY].Value;
                        if (!Path.IsPathRooted(sAdvancedLogFilename))
                        {
                            sAdvancedLogFilename = Path.Combine(baseDirectory, sAdvancedLogFilename);
                        }
                        SetAdvancedMode(sAdvancedLogFilename);
                        if (s_logMode != LoggingMode.Advanced)
                        {
                            throw new FileNotFoundException("Advanced logging config file not found", sAdvancedLogFilename);
                        }
                    }
                    else
                    {
                        // Any other level name must match a Level field, ignoring case, or the
                        // parse fails and the registry fallback applies; for example, debug maps
                        // to Level.Debug.
                        s_loggingLevel = (log4net.Core.Level)StringToEnum(typeof(log4net.Core.Level), sLogLevel);
                        // Set up before InitialiseLog4NET so that later edits to this file trigger
                        // a reload.
                        InitialiseFileSystemWatcher();
                        InitialiseLog4NET();
                    }
                    //we got to the end so the config file must be valid
                    s_isValidConfigFile = true;

                }
                catch (Exception ex)
                {
                    StringBuilder builder = new StringBuilder();
                    builder.AppendFormat("Exception caught attempting to process logging config file '{0}' : {1} --> Stack : {2}",
                        configurationFile, ex.Message, ex.StackTrace);
                    Trace(builder.ToString());
                }
                finally
                {
                    // Runs after both success and failure; only a file that did not parse to the
                    // end triggers the fallback.
                    if (!s_isValidConfigFile)
                    {
                        try
                        {
                            ReadLoggingLevelFromRegistry();
                        }
                        catch (Exception ex)
                        {
                            s_loggingLevel = log4net.Core.Level.Off;
                            Trace(String.Format("Exception caught reading the logging level from the registry : {0} --> Stack : {1}",
                                ex.Message, ex.StackTrace));
                        }
                        // Builds a Basic hierarchy even when the registry read failed, so the
                        // hierarchy exists and is marked configured.
                        InitialiseLog4NET();
                    }
                }
            }
        }

        /// <summary>
        /// Builds or rebuilds the private Basic hierarchy from the current static settings. Because
        /// the same Hierarchy object is reused, loggers already obtained from it pick up the new
        /// root level and appenders.
        /// </summary>
        private static void InitialiseLog4NET()
        {
            // Covers the case where no name has been set, such as a failed parse reached through
            // InitialiseLogger; the default name then turns the file appender off.
            if (s_application == null)
            {
                s_application = DEFAULT_APPLICATION;
            }

            if (s_package == null)
            {
                // to support upgrade from older style path assume path package is the same as application name
                s_package = s_application;
            }

            if (s_hierarchy == null)
            {
                s_hierarchy = new Hierarchy();
            }
            else
            {
                // Marks the repository unconfigured while the old appenders are removed and new
                // ones are added.
                s_hierarchy.Root.Repository.Configured = false;
                s_hierarchy.Root.RemoveAllAppenders();
            }
            // Child loggers inherit this level unless given their own, and nothing in this class
            // sets one.
            s_hierarchy.Root.Level = s_loggingLevel;

            // At Off nothing is added, so the root has no appenders.
            if (s_loggingLevel != log4net.Core.Level.Off)
            {
                AddStandardAppenders();
            }
            s_hierarchy.Root.Repository.Configured = true;
        }

        /// <summary>
        /// Adds a console appender when the registry asks for one, and a size-rolled file appender
        /// unless the application name is still the default placeholder.
        /// </summary>
        private static void AddStandardAppenders()
        {
            ReadConsoleLoggingEnabledFromRegistry();
            // The match is exact and case-sensitive; any other value, including lowercase on,
            // leaves the console off.
            if (_consoleAppenderValue == "ON")
            {
                ConsoleAppender appender = new ConsoleAppender();
                appender.Name = "Console Appender";
                appender.Layout = new PatternLayout(LAYOUT_PATTERN);
                appender.ActivateOptions();
                s_hierarchy.Root.AddAppender(appender);
            }

            // With the default name the file appender is skipped, so only the console can receive
            // output.
            if (s_application != DEFAULT_APPLICATION)
            {
                // The file name is <log path>/<package>/<application>[.<process
                // id>][.<HHmmss>].log. For package Sales, application Orders, process id 4120 and
                // multiprocess on, it ends in Sales/Orders.4120.log.
                StringBuilder filenameStringBuilder = new StringBuilder(Path.Combine(s_logPath, s_package));
                filenameStringBuilder.Append(Path.DirectorySeparatorChar);
                filenameStringBuilder.Append(s_application);
                if (s_multiProcess)
                {
                    filenameStringBuilder.Append(".");
                    filenameStringBuilder.Append(Process.GetCurrentProcess().Id);
                }
                if (_timestampFilename)
                {
                    filenameStringBuilder.Append(".");
                    // Uses local time at the moment the appenders are built, so each rebuild can
                    // open a new file name.
                    filenameStringBuilder.Append(DateTime.Now.ToString("HHmmss"));
                }
                filenameStringBuilder.Append(".log");
                string logFilename = filenameStringBuilder.ToString();

                RollingFileAppender fileappender = new RollingFileAppender();
                fileappender.Name = "File Appender";
                fileappender.AppendToFile = true;
                fileappender.File = logFilename;
                fileappender.Layout = new PatternLayout(LAYOUT_PATTERN);

                fileappender.MaxFileSize = MAX_FILE_SIZE;
                fileappender.MaxSizeRollBackups = MAX_FILES;
                // Flushing each event keeps the file current, at the cost of one write per
                // message.
                fileappender.ImmediateFlush = true;
                // Rolls on size only: when the file reaches MAX_FILE_SIZE it becomes a numbered
                // backup, and backups beyond MAX_FILES are dropped.
                fileappender.RollingStyle = RollingFileAppender.RollingMode.Size;
                fileappender.ActivateOptions();

                s_hierarchy.Root.AddAppender(fileappender);
            }
        }



        /// <summary>
        /// Derives the application name from the process main module. It uses the app domain's
        /// friendly name instead when the module is not a .exe or is one of the two listed host
        /// processes.
        /// </summary>
        private static string GetAppName()
        {
            string moduleName = null;

            try
            {
                // Reading the main module needs elevated rights, so they are asserted just around
                // the call; an exception leaves moduleName null and leads to the friendly-name
                // branch.
                SecurityPermission sp = new SecurityPermission(PermissionState.Unrestricted);
                sp.Assert();

                moduleName = System.Diagnostics.Process.GetCurrentProcess().MainModule.ModuleName;

                CodeAccessPermission.RevertAssert();
            }
            catch (Exception)
            {
                // ignore exceptions caused by the use of the console or winsock 
                // catches the problem with procmon when appending the extension of the file
            }

            if (moduleName != null && moduleName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) &&
                0 != string.Compare(moduleName, "aspnet_wp.exe") &&
                0 != string.Compare(moduleName, "w3wp.exe"))
            {

                // Cuts at the last dot, so Orders.exe gives Orders and Orders.vshost.exe gives
                // Orders.vshost before the next step.
                int idx = moduleName.LastIndexOf('.');
                if (idx > 0)
                {
                    moduleName = moduleName.Substring(0, idx);
                }

                //remove the "vshost.exe" when debugging from Visual Studio
                idx = moduleName.IndexOf(".vshost");
                if (idx >= 0)
                {
                    moduleName = moduleName.Substring(0, idx);
                }
            }
            else
            {
                moduleName = AppDomain.CurrentDomain.FriendlyName;
                // A leading slash marks a path-like friendly name: the last segment is kept and
                // cut at its first hyphen, so /a/b/Orders-12 gives Orders.
                if (moduleName[0] == '/')
                {
                    //we're running asynchronously delegate 
                    int idx = moduleName.LastIndexOf('/');
                    moduleName = moduleName.Substring(idx + 1);
                    // strip off any additional marker that plugin framework may have added
                    int pos = moduleName.IndexOf('-');
                    // A hyphen at position 0 is left in place so that the name is not emptied.
                    if (pos > 0)
                    {
                        moduleName = moduleName.Substring(0, pos);
                    }
                }
                else
                {
                    // workaround for name mangling that the plugin manager does 
                    // when loading an application. Normally the version number is denoted 
                    // in the friendly name with 'V'. We get around it by using underscore
                    // and stripping anything after the last occurance of Version info.
                    // ending in "_x-x-x"
                    Regex rgx = new Regex("_[0-9]-[0-9]-[0-9]*$");
                    // Example: Orders_1-2-3 loses its suffix and gives Orders, while a name
                    // without the suffix is kept whole.
                    Match match = rgx.Match(moduleName);
                    if (match.Success)
                    {
                        moduleName = moduleName.Substring(0, match.Index);
                    }
                }
            }

            return moduleName;
        }

        /// <summary>
        /// Hands logging to log4net's default repository, configured from the given file and
        /// watched by log4net itself. The mode becomes Advanced only if the file exists, and the
        /// caller treats anything else as a failure.
        /// </summary>
        private static void SetAdvancedMode(string filename)
        {
            try
            {
                FileIOPermission sp = new FileIOPermission(PermissionState.None);
                sp.AllLocalFiles = FileIOPermissionAccess.Read | FileIOPermissionAccess.PathDiscovery;
                sp.Assert();

                FileInfo confFile = new FileInfo(filename);
                if (confFile.Exists)
                {
                    // Configure and watch the config file
                    XmlConfigurator.ConfigureAndWatch(confFile);
                    s_logMode = LoggingMode.Advanced;
                }

                CodeAccessPermission.RevertAssert();
            }
            catch (Exception ex)
            {
                // Writes to the console rather than through Trace; the caller's
                // FileNotFoundException then records the failure.
                Console.WriteLine("Exception occured while initialising advanced logging {0}", ex.Message);
            }
        }

        /// <summary>
        /// Timer callback on a thread-pool thread; reloads the config file named after the process
        /// from the base directory.
        /// </summary>
        private static void OnWatchedFileChange(object state)
        {
            LoadAndProcessConfigFile();
        }

        #endregion

        #region ISSLog Members

        /// <summary>
        /// Looks up a public field of the type by name, ignoring case, and returns its static
        /// value; log4net's Level exposes its levels as public static fields. Throws if no field
        /// matches, for example for an empty or misspelled name.
        /// </summary>
        private static object StringToEnum(System.Type t, String Value)
        {
            FieldInfo[] Fields = t.GetFields();

            for (int i = 0; i < Fields.Length; i++)
            {
                FieldInfo fi = Fields[i];
                if (0 == string.Compare(fi.Name, Value, true))
                {
                    return fi.GetValue(null);
                }
            }

            throw new System.Exception(string.Format("Can't convert {0} to {1}", Value, t.ToString()));
        }

        /// <summary>
        /// Checks the level first so that arguments are not formatted when the level is disabled.
        /// </summary>
        public void Log(Level level, String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(level))
            {
                Logit(level, message, parameters);
            }
        }

        /// <summary>
        /// The exception overloads pass no message and rely on the logger's own level check;
        /// _category is passed as the caller boundary type.
        /// </summary>
        public void Finest(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Finest, null, exception);
            }
        }

        /// <summary>
        /// Each message overload checks its level before calling Logit, so a disabled level costs
        /// no formatting.
        /// </summary>
        public void Finest(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Finest))
            {
                Logit(log4net.Core.Level.Finest, message, parameters);
            }
        }

        public void Verbose(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Verbose, null, exception);
            }
        }

        public void Verbose(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Verbose))
            {
                Logit(log4net.Core.Level.Verbose, message, parameters);
            }
        }

        public void Finer(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Finer, null, exception);
            }
        }

        public void Finer(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Finer))
            {
                Logit(log4net.Core.Level.Finer, message, parameters);
            }
        }

        public void Trace(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Trace, null, exception);
            }
        }

        /// <summary>
        /// Inside this class, a call to Trace with one string resolves to the private static
        /// debug-output Trace(string), not to this method; outside the class only the public
        /// overloads are visible.
        /// </summary>
        public void Trace(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Trace))
            {
                Logit(log4net.Core.Level.Trace, message, parameters);
            }
        }

        public void Fine(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Fine, null, exception);
            }
        }

        public void Fine(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Fine))
            {
                Logit(log4net.Core.Level.Fine, message, parameters);
            }
        }

        public void Debug(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Debug, null, exception);
            }
        }

        public void Debug(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Debug))
            {
                Logit(log4net.Core.Level.Debug, message, parameters);
            }
        }

        public void Info(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Info, null, exception);
            }
        }

        public void Info(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Info))
            {
                Logit(log4net.Core.Level.Info, message, parameters);
            }
        }

        public void Notice(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Notice, null, exception);
            }
        }

        public void Notice(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Notice))
            {
                Logit(log4net.Core.Level.Notice, message, parameters);
            }
        }

        public void Warn(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Warn, null, exception);
            }
        }

        public void Warn(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Warn))
            {
                Logit(log4net.Core.Level.Warn, message, parameters);
            }
        }

        public void Error(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Error, null, exception);
            }
        }

        public void Error(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Error))
            {
                Logit(log4net.Core.Level.Error, message, parameters);
            }
        }

        public void Severe(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Severe, null, exception);
            }
        }

        public void Severe(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Severe))
            {
                Logit(log4net.Core.Level.Severe, message, parameters);
            }
        }

        public void Critical(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Critical, null, exception);
            }
        }

        public void Critical(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Critical))
            {
                Logit(log4net.Core.Level.Critical, message, parameters);
            }
        }

        public void Alert(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Alert, null, exception);
            }
        }

        public void Alert(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Alert))
            {
                Logit(log4net.Core.Level.Alert, message, parameters);
            }
        }

        public void Fatal(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Fatal, null, exception);
            }
        }

        public void Fatal(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Fatal))
            {
                Logit(log4net.Core.Level.Fatal, message, parameters);
            }
        }

        public void Emergency(Exception exception)
        {
            if (_logger != null)
            {
                _logger.Log(_category, log4net.Core.Level.Emergency, null, exception);
            }
        }

        public void Emergency(String message, params object[] parameters)
        {
            if (_logger != null && _logger.IsEnabledFor(log4net.Core.Level.Emergency))
            {
                Logit(log4net.Core.Level.Emergency, message, parameters);
            }
        }

        /// <summary>
        /// Formats only when arguments were given, so a message with literal braces and no
        /// arguments is logged as is. A FormatException retries with StringFormatEx; if that also
        /// fails, or any other exception occurs, the raw message is logged unformatted.
        /// </summary>
        private void Logit(Level level, String message, params object[] parameters)
        {
            if (parameters.Length > 0)
            {
                string formattedResult;
                try
                {
                    formattedResult = string.Format(message, parameters);
                }
                catch (FormatException)
                {
                    formattedResult = StringFormatEx(message, parameters);
                    if (formattedResult == null)
                    {
                        _logger.Log(_category, level, message, null);
                        return;
                    }
                }
                catch
                {
                    _logger.Log(_category, level, message, null);
                    return;
                }

                // A first argument that is an exception is both formatted into the text and
                // attached as the event's exception, as in Error("Failed: {0}", ex).
                if (parameters[0] is Exception)
                {
                    _logger.Log(_category, level, formattedResult, parameters[0] as Exception);
                }
                else
                {
                    _logger.Log(_category, level, formattedResult, null);
                }
            }
            else
            {
                _logger.Log(_category, level, message, null);
            }
        }

        /// <summary>
        /// Handle unmatched cases
        /// </summary>
        /// <param name="message"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public static String StringFormatEx(string message, params object[] args)
        {
            // Matches either a literal {{ or a well-formed placeholder such as {0}, {1,-5} or
            // {2:N2}. The (?nx) options make only named groups capture and allow spaces inside the
            // pattern.
            Regex reg = new Regex(@"(?nx) (?<doubleopen> \{\{) | (?<pattern> \{ (?<index>[0-9]+) (, (?<allignment>-?[0-9]+))? (: (?<format>[^\}]+))? \})");

            String ret;

            Match match = reg.Match(message);
            if (match.Success)
            {
                System.Text.StringBuilder sb = new StringBuilder();
                int pos = 0;
                string sNonParam;
                // Text between matches has its braces doubled, while each placeholder is copied as
                // is, so only valid placeholders reach string.Format. Example: "Value {0} in
                // {set}" with 5 becomes "Value {0} in {{set}}" and formats to "Value 5 in {set}".
                while (match.Success)
                {
                    sNonParam = message.Substring(pos, match.Index - pos);
                    sNonParam = sNonParam.Replace("{", "{{");
                    sNonParam = sNonParam.Replace("}", "}}");

                    sb.Append(sNonParam);
                    pos = match.Index;

                    Group pattern = match.Groups["pattern"];
                    // A {{ match has an empty pattern group and pos is not advanced, so the {{
                    // stays in the next literal run, is escaped there and prints as {{.
                    if (pattern != null && pattern.Value != null && pattern.Value.Length > 0)
                    {
                        sb.Append(pattern.Value);
                        pos += match.Length;
                    }
                    match = match.NextMatch();
                }

                sNonParam = message.Substring(pos, message.Length - pos);
                sNonParam = sNonParam.Replace("{", "{{");
                sNonParam = sNonParam.Replace("}", "}}");

                sb.Append(sNonParam);

                ret = sb.ToString();
            }

            else
            {
                // With no placeholder at all, every brace is escaped so the text prints literally.
                ret = message.Replace("{", "{{");
                ret = ret.Replace("}", "}}");
            }


            try
            {
                // Still fails if an index exceeds the argument count, such as {3} with two
                // arguments; null tells Logit to log the raw message.
                ret = string.Format(ret, args);
            }
            catch (FormatException)
            {
                ret = null;
            }
            return ret;

        }
        #endregion

        #region Properties
        /// <summary>
        /// Lets callers skip building costly messages; returns false when setup failed and no
        /// logger exists.
        /// </summary>
        public bool IsFinestEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Finest);

                return false;
            }
        }

        public bool IsVerboseEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Verbose);

                return false;
            }
        }

        public bool IsFinerEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Finer);

                return false;
            }
        }

        public bool IsTraceEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Trace);

                return false;
            }
        }

        public bool IsFineEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Fine);

                return false;
            }
        }

        public bool IsDebugEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Debug);

                return false;
            }
        }

        public bool IsInfoEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Info);

                return false;
            }
        }

        public bool IsNoticeEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Notice);

                return false;
            }
        }

        public bool IsWarnEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Warn);

                return false;
            }
        }

        public bool IsErrorEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Error);

                return false;
            }
        }

        public bool IsSevereEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Severe);

                return false;
            }
        }

        public bool IsCriticalEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Critical);

                return false;
            }
        }

        public bool IsAlertEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Alert);

                return false;
            }
        }

        public bool IsFatalEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Fatal);

                return false;
            }
        }

        public bool IsEmergencyEnabled
        {
            get
            {
                if (_logger != null)
                    return _logger.IsEnabledFor(log4net.Core.Level.Emergency);

                return false;
            }
        }

        #endregion

        #region Event handlers
        /// <summary>
        /// All four handlers restart the same one-shot timer, so a burst of events closer together
        /// than TIMEOUT_MILLIS produces a single reload, TIMEOUT_MILLIS after the last event.
        /// </summary>
        static void File_Changed(object sender, FileSystemEventArgs e)
        {
            s_timer.Change(TIMEOUT_MILLIS, -1);
        }

        private static void File_Created(object sender, FileSystemEventArgs e)
        {
            s_timer.Change(TIMEOUT_MILLIS, -1);
        }

        private static void File_Renamed(object sender, RenamedEventArgs e)
        {
            s_timer.Change(TIMEOUT_MILLIS, -1);
        }

        /// <summary>
        /// A delete also schedules a reload; that reload then fails to load the file and falls back
        /// to the registry level.
        /// </summary>
        private static void File_Deleted(object sender, FileSystemEventArgs e)
        {
            s_timer.Change(TIMEOUT_MILLIS, -1);
        }
        #endregion


        /// <summary>
        /// Computes the common application data folder joined with LOGSTORE_PATH on first read and
        /// caches the result, asserting path discovery only around the folder lookup.
        /// </summary>
        public static string DefaultLogPath
        {
            get
            {
                if (_defaultLogPath == null)
                {
                    FileIOPermission fp = new FileIOPermission(PermissionState.None);
                    fp.AllLocalFiles = FileIOPermissionAccess.PathDiscovery;
                    fp.Assert();
                    string path = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                    CodeAccessPermission.RevertAssert();
                    // Backslashes in the constant become the platform separator, so on Unix-like
                    // systems the path uses forward slashes.
                    _defaultLogPath = Path.Combine(path, LOGSTORE_PATH.Replace('\\', Path.DirectorySeparatorChar));
                }

                return _defaultLogPath;
            }
        }
    }
}
