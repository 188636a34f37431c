''' <summary>
''' Gathers the engine's shared codes: registry root keys, registry and file names, product,
''' application and module numbers, connection, language, logon, profile-right, date-mode and locale
''' codes, plus structures for file-tree attributes and attribute filters. The enums are nested in
''' csEngineConstants, so callers name them as csEngineConstants.LS_APPLICATION and so on. Many
''' enums give one number several names, so aliases compare equal by value.
''' csEngineFormSystemWarning and csEngineFormDebug are plain public-field holders for a product
''' name, message text and display settings. csEnginePublic builds one csEngineBase per instance and
''' passes that same object to the Initialize of most of its subsystem fields in its constructor, so
''' those subsystems share whatever state it keeps.
''' </summary>
Public Class csEngineConstants

    ''' <summary>
    ''' As members of an Integer enum these hexadecimal literals are negative: &amp;H80000000 is
    ''' -2147483648, and each later key is one higher, up to &amp;H80000006 = -2147483642, so code
    ''' that prints or stores them sees negative numbers.
    ''' </summary>
    Enum LS_WINREG
        IS_HKEY_CLASSES_ROOT = &H80000000
        IS_HKEY_CURRENT_USER = &H80000001
        IS_HKEY_LOCAL_MACHINE = &H80000002
        IS_HKEY_USERS = &H80000003
        IS_HKEY_PERFORMANCE_DATA = &H80000004
        IS_HKEY_CURRENT_CONFIG = &H80000005
        IS_HKEY_DYN_DATA = &H80000006
    End Enum

    ''' <summary>
    ''' Being Const, these strings are compiled into each caller, so a caller in another assembly
    ''' keeps the old text until it is rebuilt.
    ''' </summary>
    Public Const LS_AGORA_WIN_REG_SOFTWARE_TAG As String = "Software"
    Public Const LS_AGORA_WIN_REG_PROJECT_TAG As String = "Vision"
    Public Const LS_AGORA_WIN_REG_ENGINE_TAG As String = "LsAgEg10"
    Public Const LS_AGORA_WIN_REG_INSTALL_TAG As String = "LsAgInstall"

    ''' <summary>
    ''' Bare file names with no folder, so the directory they are read from comes from the code that
    ''' uses them.
    ''' </summary>
    Public Const LS_AGORA_CLIENT_DATABASE_FILE As String = "LsAgEg10.mdb"
    Public Const LS_AGORA_CLIENT_SYNC_VERSION_FILE As String = "LsVSync.ini"
    Public Const LS_AGORA_CLIENT_SYNC_PRODUCT_LIST_FILE As String = "LsVSync.lst"

    'application inclusion modes
    Enum LS_SERIAL_SUBMODULE
        ''' <summary>
        ''' Values are not in declaration order (8 is listed before 6) and run 1 to 10, then 16;
        ''' IS_MAX (40) lies well above the highest member, so it works as a bound and not as a
        ''' count of members.
        ''' </summary>
        IS_VISION_ALERT = 1
        IS_VISION_REPORT_DESK = 2
        IS_VISION_DATA_WHAREHOUSE = 3
        IS_VISION_MICROSOFT_ANALYSIS_SERVICES = 4
        IS_VISION_GENERATOR = 5
        IS_VISION_CONSOLIDATIONS_EXTENSION = 8
        IS_VISION_BUDGET_MANAGMENT_FOR_RALBETEC = 6
        IS_VISION_ETL = 7
        IS_VISION_GENERIC_BUDGET_MANAGEMENT = 9
        IS_VISION_CUSTOM_FENTENO = 10
        SERIAL_SUBMODULE_INDUSTRY_SECTOR_GROUPS_16 = 16
        IS_MAX = 40
    End Enum

    ''' <summary>
    ''' Codes up to MAX_COUNT are not strictly in declaration order (IS_ANY 17 follows
    ''' IS_SERIAL_POOLED 18) and 14 is unused. MAX_COUNT equals IS_F9 (20), so it is the highest
    ''' code and not the number of codes. Because aliases share values, EXCEL = IS_XL is True, and
    ''' turning a shared value back into a name through the Enum methods may return any of its
    ''' aliases.
    ''' </summary>
    Enum LS_APPLICATION
        IS_NONE = 0
        IS_SETUP = 1
        IS_XL = 2
        IS_EXECUTIVE = 3
        IS_WORD = 4
        IS_ALERT = 5
        IS_REPORT_DESK = 6
        IS_CUBE_ANALYSIS = 7
        IS_REPORT_WRITER = 8
        IS_FENTENO_QUERY_SERVICES = 9
        ' The name the Fenteno SQL query tool (051) starts its session under.
        ap_DataLinker = IS_FENTENO_QUERY_SERVICES
        IS_GENERATOR = 10
        IS_WAREHOUSE = 11
        IS_RALBETEC_VBM = 12
        IS_GENERIC_VBM = 13
        IS_ETL = 15
        IS_NET_ENTERPRISE = 16
        IS_SERIAL_POOLED = 18
        IS_ANY = 17
        IS_OTHER = 19
        IS_F9 = 20
        MAX_COUNT = 20
        ' Names that the setup (034, 013) and BIRT (026) callers use. Where a name means one of the
        ' codes above it is that code; the applications this engine has no code for get values
        ' above MAX_COUNT, for which the serial keys hold no users.
        LS_APP_NOTSET = IS_NONE
        LS_SETUP = IS_SETUP
        LS_APP_EXCEL = IS_XL
        LS_APP_WORD = IS_WORD
        LS_APP_EXECUTIVE = IS_EXECUTIVE
        EXCEL = IS_XL
        WORD = IS_WORD
        VISION_EXEC = IS_EXECUTIVE
        EXEC = IS_EXECUTIVE
        EXCEL_ACTIVEX_CURRENT = IS_XL
        WORD_ACTIVEX = IS_WORD
        LS_APPLICATION_VISION_XL = IS_XL
        LS_APPLICATION_VISION_EXEC = IS_EXECUTIVE
        LS_APPLICATION_VISION_WORD = IS_WORD
        LS_APPLICATION_VISION_SETUP = IS_SETUP
        LS_APPLICATION_VISION_ALERT = IS_ALERT
        LS_APPLICATION_VISION_NETENTERPRISE_PLUGIN = IS_NET_ENTERPRISE
        LS_APPLICATION_CUBE_ANALYSIS = IS_CUBE_ANALYSIS
        LS_APPLICATION_WAREHOUSE = IS_WAREHOUSE
        LS_APPLICATION_VISIONGENERATOR = IS_GENERATOR
        LS_APPLICATION_QUERYSERVICE = IS_FENTENO_QUERY_SERVICES
        ''' <summary>
        ''' These run from 21, one past MAX_COUNT, to 64 with no gaps or repeats, so a test Value
        ''' &gt; MAX_COUNT picks out exactly this block.
        ''' </summary>
        LS_APP_ABS = 21
        LS_APP_ADMIN = 22
        LS_APP_BUDGET = 23
        LS_APP_FIXED = 24
        LS_APP_FORECAST = 25
        LS_APP_PLANNING = 26
        LS_APP_SCORECARD = 27
        LS_APP_VISION = 28
        LS_APP_EVOLUTION = 29
        LS_MENU = 30
        LS_LOCALBROWSE = 31
        LS_APP_MANUAL_ALLOC = 32
        LS_APP_DEALERBOSS = 33
        LS_APP_BOSS = 34
        LS_APP_FILE_SYS = 35
        LS_APP_DATA_TRANSFER = 36
        LS_APP_SFA = 37
        LS_APP_SIGNALLING = 38
        LS_APP_MAXMASTER = 39
        LS_APP_VISION_INSTALL = 40
        LS_APP_BGT = 41
        LS_APP_EVENT_MASTER_WEBAPP = 42
        LS_APP_BIRT = 43
        LS_APPLICATION_VISION_NET_ENTERPRISE_MANAGER = 44
        LS_VxVISION = 45
        LS_DPC = 46
        LS_SMALLERTOWN = 47
        LS_RETAILGENERAL = 48
        LS_FUELCARD = 49
        LS_CONNECTIONS = 50
        LS_E_MONITOR = 51
        LS_GENERIC = 52
        LS_GATEWAY = 53
        LS_ENGINE = 54
        LS_METADATA = 55
        PROCESS_PROXY = 56
        POWERPOINT = 57
        TASK_MANAGER = 58
        BACKGROUND_TASK = 59
        GSP = 60
        VISION_PROCESS_SERVER = 61
        BUDGET_EXEC = 62
        SDQ = 63
        TRADE = 64
    End Enum

    ''' <summary>
    ''' IS_APP_START equals IS_APP_XL (80); every IS_APP_ member lies from 80 to 93 and every other
    ''' member except IS_MAX is below 80, so a value of IS_APP_START or more names an application
    ''' rather than a module. IS_MAX (100) bounds both blocks.
    ''' </summary>
    Enum LS_APP_MODULE_VISIBLE
        IS_XL_CUBE_ANALYSIS = 1
        IS_XL_DRILLDOWN = 2
        IS_XL_COLLATOR = 3
        IS_SECURITY_VIEWS = 5
        IS_SECURITY_REMOTE = 6
        IS_ALCHEMY_QUERY_EXPORT_IMPORT = 7
        IS_REPORT_DESIGNER_WIZARD = 8
        IS_FORMAT_TABLES = 9
        IS_ALERTS = 10
        IS_EMAIL = 11
        IS_REPORT_WIZARD = 12
        IS_WORD_CUBE_ANALYSIS = 20
        IS_WORD_DRILLDOWN = 21
        IS_MICROSOFT_ANALYSIS_SERVICES = 30
        IS_CONSOLIDATION_EXTENSION = 31
        IS_XL_REPORT_DESIGNER = 32
        IS_XL_ANALYSIS = 33
        IS_XL_COMMENT_VIEWER = 34
        IS_XL_FUNCTION_LAUNCHER = 35
        IS_XL_FORMULA_EXPORT_IMPORT = 36
        IS_XL_FORMULA_FILL = 37
        IS_XL_ALERTS = 38
        IS_XL_PRODUCT_TASK = 39
        IS_PRODUCT_LANGUAGES = 50
        IS_USER_DEFINED_OUTPUTS = 51
        IS_QUERY_WIZARD = 52
        IS_CUSTOM_FENTENO = 53
        IS_APP_XL = 80
        IS_APP_WORD = 81
        IS_APP_EXECUTIVE = 82
        IS_APP_ALERT = 83
        IS_APP_GENERATOR = 84
        IS_APP_REPORT_DESK = 85
        IS_APP_CUBE_ANALYSIS = 86
        IS_APP_DATA_WAREHOUSE = 87
        IS_APP_DATA_WAREHOUSE_PUMP = 88
        IS_APP_REPORT_WRITER = 89
        IS_APP_ETL = 90
        IS_APP_RALBETEC_VBM = 91
        IS_APP_GENERIC_BUDGET_MANAGEMENT = 92
        IS_APP_FENTENO_QUERY_SERVICES = 93
        IS_MAX = 100
        IS_APP_START = 80
    End Enum

    Enum LS_SERVER_LIST_TYPES 'most of these servers are generic and are using IS_ALL_SERVERS list
        IS_ALL_SERVERS = 2
        IS_MICROSOFT_SQL = 4
    End Enum

    ''' <summary>
    ''' The superuser name is all lower case while the profile codes are capitalised, so a
    ''' case-sensitive comparison has to match these spellings exactly.
    ''' </summary>
    Public Const LE_USER_NAME_SUPERUSER As String = "system"
    Public Const LE_USER_PROFILE_CODE_GUEST As String = "Guest"
    Public Const LE_USER_PROFILE_CODE_ADMIN As String = "Admin"

    'browse/shell flags
    Enum LS_BROWSE
        ''' <summary>
        ''' Each value equals the LS_SPECIAL_DIR member for the same folder (FOR_DESKTOP and
        ''' IS_DESKTOP are 0, FOR_TEMPLATES and IS_TEMPLATES are 21), so a value can be cast from
        ''' one enum to the other; 1 and 12 to 15 have no member.
        ''' </summary>
        FOR_DESKTOP = 0
        FOR_PROGRAMS = 2
        FOR_CONTROLS = 3
        FOR_PRINTERS = 4
        FOR_PERSONAL = 5
        FOR_FAVORITES = 6
        FOR_STARTUP = 7
        FOR_RECENT = 8
        FOR_SEND_TO = 9
        FOR_BIT_BUCKET = 10
        FOR_START_MENU = 11
        FOR_DESKTOPDIRECTORY = 16
        FOR_DRIVES = 17
        FOR_NETWORK = 18
        FOR_NETHOOD = 19
        FOR_FONTS = 20
        FOR_TEMPLATES = 21
    End Enum

    ''' <summary>
    ''' Apart from IS_DEFAULT, each member is a distinct single bit, so they combine with Or:
    ''' IS_RETURN_ONLY_FS_DIRS Or IS_RETURN_FS_ANCESTORS gives &amp;H9. IS_DEFAULT is the same bit
    ''' as IS_RETURN_ONLY_FS_DIRS, so passing it sets that flag.
    ''' </summary>
    Enum LS_BROWSE_FLAG
        IS_DEFAULT = 1
        IS_RETURN_ONLY_FS_DIRS = &H1
        IS_DONT_GOBEL_OW_DOMAIN = &H2
        IS_RETURN_FS_ANCESTORS = &H8
        IS_COMPUTER = &H1000
        IS_PRINTER = &H2000
    End Enum

    ''' <summary>
    ''' FILE_EXISTS and PATH_EXISTS are both 0, so one success value serves both checks. The others
    ''' are 53, 71 (&amp;H47) and 76 (&amp;H4C), the Visual Basic run-time error numbers for file
    ''' not found, disk not ready and path not found, so they can be compared with Err.Number.
    ''' </summary>
    Enum LS_LIBRARY
        FILE_EXISTS = 0
        PATH_EXISTS = 0
        FILE_NOT_FOUND = 53
        DISK_NOT_READY = &H47
        PATH_NOT_FOUND = &H4C
    End Enum

    ''' <summary>
    ''' Codes 0 to 19 are contiguous and IS_PLUGIN jumps to 99. IS_XL and IS_OTHER here (14 and 18)
    ''' differ from the same-named LS_APPLICATION members (2 and 19), so qualify the enum name
    ''' wherever these are used.
    ''' </summary>
    Enum LS_CONNECTION
        IS_NONE = 0
        IS_MSSQL = 1
        IS_MSOLAP = 2
        IS_ORACLE = 3
        IS_ACCESS = 4
        IS_DBASE = 5
        IS_FOXPRO = 6
        IS_SYBASE = 7
        IS_CACHE = 8
        IS_CONCORDE = 9
        IS_DB2 = 10
        IS_BTRIEVE = 11
        IS_RETRIEVE = 12
        IS_MICROFOCUS = 13
        IS_XL = 14
        IS_TEXT = 15
        IS_MISAG = 16
        IS_MYSQL = 17
        IS_OTHER = 18
        IS_VISION_CACHE = 19
        IS_PLUGIN = 99
    End Enum

    Enum LS_CONNECTION_FLAGS
        ''' <summary>
        ''' These are sequential numbers, not bits. 1 Or 2 gives 3, which is IS_SYTAREL_SUPPORTED,
        ''' so they cannot be combined into one mask. IS_MAX (10) is the upper bound.
        ''' </summary>
        IS_DATA_PUMP_ONLY_FENTENO = 1
        IS_VBM_SUPPORTED = 2
        IS_SYTAREL_SUPPORTED = 3
        IS_CUSTOM_FENTENO = 4
        IS_MAX = 10
    End Enum

    ''' <summary>
    ''' Upper bounds on code length: for example, a sub code of 6 characters is one over
    ''' IS_SUB_CODE_LENGTH_MAX.
    ''' </summary>
    Public Enum LS_CONNECTION_LIMITS
        IS_SUB_CODE_LENGTH_MAX = 5
        IS_ALIAS_CODE_LENGTH_MAX = 100
    End Enum

    ''' <summary>
    ''' IS_UNTESTED is 0, the value a newly declared variable of this enum holds, so an unset status
    ''' reads as untested; failure is 9, not a negative number.
    ''' </summary>
    Enum LS_CONNECTION_STATUS
        IS_OK = 1
        IS_UNTESTED = 0
        IS_FAILED = 9
    End Enum

    ''' <summary>
    ''' Mixes two kinds of value: selectors IS_GENERAL 1, IS_CUBE 3 and IS_PARTIAL_LOOKUP 5, with
    ''' IS_MAX equal to the last of them, and the plain numbers IS_DEFAULT_VALUE 20000 and
    ''' IS_DEFAULT_VALUE_CUBE 100000. IS_DEMO_MODE (99) lies above IS_MAX, so a range check against
    ''' IS_MAX rejects it.
    ''' </summary>
    Enum LS_CONNECTION_TRANS_LIMIT
        IS_GENERAL = 1
        IS_CUBE = 3
        IS_PARTIAL_LOOKUP = 5
        IS_MAX = 5
        IS_DEFAULT_VALUE = 20000
        IS_DEFAULT_VALUE_CUBE = 100000
        IS_DEMO_MODE = 99
    End Enum

    ''' <summary>
    ''' Languages use indexes 0 to 15, so MAX_COUNT (15) is the last index and 0 To MAX_COUNT visits
    ''' 16 entries. IS_ALL (16) is one past that and USE_DEFAULT (-1) is below it, so neither
    ''' indexes a language. RUSSIAN reuses OTHER_1's slot 12.
    ''' </summary>
    Enum LS_LANGUAGE
        ENGLISH = 0
        JAPANESE = 1
        SPANISH = 2
        GERMAN = 3
        FRENCH = 4
        ITALIAN = 5
        CHINESE_S = 6
        CHINESE_T = 7
        KOREAN = 8
        INDONESIAN = 9
        GREEK = 10
        PORTUGUESE = 11
        OTHER_1 = 12
        OTHER_2 = 13
        OTHER_3 = 14
        OTHER_4 = 15
        RUSSIAN = OTHER_1
        IS_ALL = 16
        MAX_COUNT = 15
        USE_DEFAULT = -1
        LG_ENGLISH = ENGLISH
        ' Names that the setup callers (034) use.
        EN_GB = ENGLISH
        LS_ENG = ENGLISH
        LS_LANGUAGE_ENGLISH = ENGLISH
        TRANSLATION_LANGUAGE = USE_DEFAULT
        LS_LNG_DOWNLOAD = USE_DEFAULT
    End Enum

    ''' <summary>
    ''' Only IS_OK is 0; errors are both negative (IS_CONNECTION_ERROR is -1) and positive (2, 3, 4
    ''' and 99), so testing the sign alone does not tell success from failure.
    ''' </summary>
    Enum LS_START
        IS_OK = 0
        IS_CONNECTION_ERROR = -1
        IS_OTHER_ERROR = 2
        IS_PERMISSIONS_PROBLEM = 3
        IS_RUNTIME_ERROR = 4
        IS_INSTALL_REQUIRED = 99
    End Enum

    ''' <summary>
    ''' IS_PERSONAL and IS_MY_DOCUMENTS share 5; the numbers 1, 12 to 15, 42 and 44 have no member.
    ''' Values up to 21 match LS_BROWSE.
    ''' </summary>
    Enum LS_SPECIAL_DIR
        IS_DESKTOP = 0
        IS_PROGRAMS = 2
        IS_CONTROLS = 3
        IS_PRINTERS = 4
        IS_PERSONAL = 5
        IS_MY_DOCUMENTS = 5
        IS_FAVORITES = 6
        IS_STARTUP = 7
        IS_RECENT = 8
        IS_SENDTO = 9
        IS_BITBUCKET = 10
        IS_STARTMENU = 11
        IS_DESKTOPDIRECTORY = 16
        IS_DRIVES = 17
        IS_NETWORK = 18
        IS_NETHOOD = 19
        IS_FONTS = 20
        IS_TEMPLATES = 21
        IS_COMMON_STARTMENU = 22
        IS_COMMON_PROGRAMS = 23
        IS_COMMON_STARTUP = 24
        IS_COMMON_DESKTOPDIRECTORY = 25
        IS_APPDATA = 26
        IS_PRINTHOOD = 27
        IS_LOCAL_APPDATA = 28
        IS_ALTSTARTUP = 29
        IS_COMMON_ALTSTARTUP = 30
        IS_COMMON_FAVORITES = 31
        IS_INTERNET_CACHE = 32
        IS_COOKIES = 33
        IS_HISTORY = 34
        IS_COMMON_APPDATA = 35
        IS_WINDOWS = 36
        IS_SYSTEM = 37
        IS_PROGRAM_FILES = 38
        IS_MYPICTURES = 39
        IS_PROFILE = 40
        IS_SYSTEMX86 = 41
        IS_PROGRAM_FILES_COMMON = 43
        IS_COMMON_TEMPLATES = 45
        IS_COMMON_DOCUMENTS = 46
        IS_COMMON_ADMINTOOLS = 47
    End Enum

    ''' <summary>
    ''' Sequential values, not bits: IS_READ Or IS_WRITE is 3, the same number as IS_EXECUTE, so
    ''' combining modes with Or can't be told apart from execute.
    ''' </summary>
    Enum LS_TREE_NODE_SECMASK_MODES
        IS_READ = 1
        IS_WRITE = 2
        IS_EXECUTE = 3
    End Enum

    ''' <summary>
    ''' IS_OK is 0 and IS_CANCELLED is -1, with the reasons 1 to 15 contiguous, so any nonzero
    ''' result is something other than plain success, and code that maps results to messages has 17
    ''' values to handle.
    ''' </summary>
    Enum LS_USER_LOGON
        IS_OK = 0
        IS_CANCELLED = -1
        IS_USER_NOT_FOUND = 1
        IS_TOO_MANY_ATTEMPTS = 2
        IS_PASSWORD_INVALID = 3
        IS_PASSWORD_EXPIRED = 4
        IS_MUST_LOGIN_AS_SUPERUSER = 5
        IS_CANT_USE_SUPERUSER = 6
        IS_ANOTHER_COMPUTER_ALREADY_USING_THIS_USER = 7
        IS_SERIALISATION_KEY_INVALID = 8
        IS_SERIALISATION_EXPIRED = 9
        IS_SERIALISATION_EXPIRES_SOON = 10
        IS_SERIALISATION_DENIES_ACCESS_TO_THIS_APPLICATION = 11
        IS_USER_NOT_ALLOCATED_TO_THIS_APPLICATION = 12
        IS_USER_MAXED_OUT_FENTENO_USER_COUNTS_WARNING = 13
        IS_USER_MAX_LIMIT_EXCEEDED = 14
        IS_LICENSEE_NO_IS_NOT_UNIFORM = 15
    End Enum

    ''' <summary>
    ''' Length limits for user, profile and remote security fields; the user code allows 40 while
    ''' the user password and profile code allow 15 each.
    ''' </summary>
    Enum LS_USER_LIMITS
        IS_USER_CODE_MAX_LENGTH = 40
        IS_USER_DESC_MAX_LENGTH = 60
        IS_USER_PASSWORD_MAX_LENGTH = 15
        IS_PROFILE_CODE_MAX_LENGTH = 15
        IS_PROFILE_DESC_MAX_LENGTH = 30
        IS_REMOTE_SECURITY_CODE_MAX_LENGTH = 20
        IS_REMOTE_SECURITY_PASSWORD_MAX_LENGTH = 15
        IS_REMOTE_SECURITY_GROUP_CODE_MAX_LENGTH = 20
        IS_REMOTE_SECURITY_GROUP_DESC_MAX_LENGTH = 60
    End Enum

    ''' <summary>
    ''' Members are grouped by feature, not by value: VBM_GENERIC_ACCESS (128) sits under general
    ''' and SRV_VBM_SUN (105) under tasks. MAX_PART_1 (59), MAX_PART_2 (99) and MAX_PART_3 (139) are
    ''' the tops of the ranges 11-59, 60-99 and 100-139, and MAX_COUNT repeats the last.
    ''' PROFILE_PART_2_OFFSET (100) is one past MAX_PART_2, so subtracting it from a value in
    ''' 100-139 gives 0-39; for example, EXEC_CHART 110 gives 10.
    ''' </summary>
    Enum LS_USER_PROFILE

        '**************************************************************************
        ' MAX_COUNT needs to be altered if LS_USER_PROFILE is ever added to
        '**************************************************************************

        'general
        GEN_SEND_DATA_EDITOR = 11
        VBM_SUN_SUPER_USER = 12
        VBM_GENERIC_SUPER_USER = 13
        VBM_GENERIC_ACCESS = 128
        VBM_SUN_ACCESS = 134

        'reserved 14-19
        GEN_DICTIONARY = 20
        GEN_FORMAT_TABLE_EDIT = 21
        GEN_REPORT_PERIOD_DATE = 22
        GEN_LANGUAGES = 23
        GEN_LANGUAGE_REFERENCE_TABLE = 24
        GEN_HIERARCHIES = 25
        GEN_SHOW_DETAILS = 26
        GEN_QUERY_TEMPLATES_SAVE = 136
        GEN_QUERY_TEMPLATES_OPEN = 137
        GEN_QUERY_TEMPLATES_EDIT = 138
        GEN_QUERY_TEMPLATES_DELETE = 139


        'tasks
        SRV_ETL = 30
        SRV_COMMAND_LINE = 31
        SRV_EMAIL = 32
        SRV_SCEDULER = 33
        SRV_EXECUTIVE_WORKBOOK = 34
        SRV_EXCEL_WORKBOOK = 35
        SRV_WORD = 36
        SRV_ALERT_FUNCTION = 37
        SRV_EXIT_TASK = 38
        SRV_DELAY = 39
        SRV_RESCHEDULE_ON_ERROR = 60
        SRV_RESCHEDULE_TASK = 61
        SRV_WORKSTATION_MESSAGE = 62
        SRV_PRODUCT_TASK = 63
        SRV_REPORT_DESK = 64
        SRV_VBM_SUN = 105
        SRV_VBM_GENERIC = 106

        'excel
        XL_DATA_LINK = 40
        XL_SUMMARY_LINK_BUILDER = 41
        XL_SUMMARY_LINK = 42
        XL_SUMMARY_REPORT = 43
        XL_DETAIL_REPORT = 44
        XL_SEND_DATA_PERIODS = 45
        XL_SEND_DATA = 46
        XL_SEND_REF_DETAIL = 47
        XL_MACRO_BUILDER = 48
        XL_RECALCULATE = 49
        XL_FORMAT_TABLE = 50
        XL_DATA_SELECTOR = 51
        XL_FUNCTION_LAUNCHER = 52
        XL_EMAIL = 53
        XL_DRILLDOWN = 54
        XLB_LEDGER_IMPORT = 101
        XLB_DATA_BALANCES = 102
        XLB_DRILLDOWN = 103
        XLB_COLLECT = 104
        XL_OFFLINE_FORMULAS = 135
        XL_CUBE_ANALYSIS = 56
        XL_FORMULA_FILL_FORMULAS = 57
        XL_TASKS = 58 'non-GAL feature (only used by Picker)
        XL_REPORT_WIZARD = 59

        'words
        WRD_DATA_LINK = 71
        WRD_SUMMARY_LINK = 72
        WRD_DETAIL_REPORT = 73
        WRD_SUMMARY_REPORT = 74
        WRD_MERGE = 75
        WRD_RECALCULATE = 76
        WRD_EQUATION_EDITOR = 77
        WRD_EMAIL = 78
        WRD_FORMAT_TABLE = 79
        WRD_DRILLDOWN = 80
        WRD_CUBE_ANALYSIS = 81

        'executive
        EXEC_DATA_LINK = 91
        EXEC_SUMMARY_LINK = 92
        EXEC_DETAIL_REPORT = 93
        EXEC_SUMMARY_REPORT = 94
        EXEC_CUBE_ANALYSIS = 95
        EXEC_EMAIL = 96
        EXEC_DESIGN_MODE = 97
        EXEC_SAVE = 98
        EXEC_SAVE_AS = 99
        EXEC_CHART = 110
        EXEC_ARCHIVE = 111
        EXEC_PROMPT = 112
        EXEC_DRILL_PATHS_SAVE = 113
        EXEC_ATTACHMENTS = 114
        EXEC_PRESET_WORKBOOKS = 115
        EXEC_STANDARD_WORKBOOKS = 116
        EXEC_FORMAT_TABLES = 117
        EXEC_DRILLDOWN = 120
        EXEC_TRANSACTIONS = 121
        EXEC_EXPAND = 122
        EXEC_BREAKOUT = 123
        EXEC_FILTER = 124
        EXEC_CUSTOM_DRILL = 125
        EXEC_TASK = 126
        EXEC_SPECIALIZED_DRILL = 127
        EXEC_OUTPUT_PRINT = 130
        EXEC_OUTPUT_PDF = 131
        EXEC_OUTPUT_OFFICE = 132
        EXEC_OUTPUT_HTML = 133

        'Max
        MAX_PART_1 = 59
        MAX_PART_2 = 99
        MAX_PART_3 = 139
        MAX_COUNT = 139

        PROFILE_PART_2_OFFSET = 100
    End Enum

    Enum LS_USER_PROFILE_PRODUCT
        IS_SECURITY_ENABLED = 1
        IS_LOCAL_USERID = 2
        IS_OTHER = 3
    End Enum

    ''' <summary>
    ''' Option list kinds run 8 to 12, with IS_CUSTOM at 99; nothing below 8 is defined, so 0 is not
    ''' a valid kind.
    ''' </summary>
    Enum LS_OPTIONS
        IS_YES_NO = 8
        IS_USER_PROFILES = 9
        IS_CUSTOM_CHECK_LIST = 10
        IS_WINDOWS_DOMAINS = 11
        IS_WINDOWS_DOMAIN_USERS = 12
        IS_CUSTOM = 99
    End Enum

    ''' <summary>
    ''' Status codes run 0 to 6, plus IS_CANCELLED at 9. SS_DISABLED and SS_PASSWORD_ALLOWED share 0
    ''' and 1 with IS_INACTIVE and IS_ACTIVE. The other two SS_ members (10 and 11) sit above every
    ''' status, so they never collide with one.
    ''' </summary>
    Enum LS_USER_SINGLE_SIGNON
        IS_INACTIVE = 0
        IS_ACTIVE = 1
        INVALID_USER_MAPPING = 2
        USER_NOT_MAPPED = 3
        USER_NOT_MAPPED_BUT_ADMIN = 4
        USER_MAPPED_BUT_DOES_NOT_HAVE_ADMIN_RIGHTS = 5
        MORE_THAN_ONE_GLOBAL_SECURITY_SERVICE_PRESENT = 6
        IS_CANCELLED = 9
        ' Names the logon dialog (011) uses.
        SS_DISABLED = IS_INACTIVE
        SS_PASSWORD_ALLOWED = IS_ACTIVE
        SS_SYSTEM_SERVICE_ALLOWED = 10
        SS_SIGNON_OPENSSO_LOOPBACK = 11
    End Enum

    ''' <summary>
    ''' IS_DEFAULT is 0, so an unset sort variable means default order rather than ascending.
    ''' </summary>
    Enum LS_OPTIONS_SORT
        IS_DEFAULT = 0
        IS_ASCENDING = 1
        IS_DESCENDING = 2
    End Enum

    Enum LS_DESKTOP
        IS_MENU = 1
        IS_STATUS = 2
        IS_MESSAGE = 3
        IS_CAPTION = 4
        IS_SM_CAPTION = 5
        IS_ICON = 6
    End Enum

    Enum LS_WINDOWS_VERSION
        IS_WINNT = 1
        IS_WIN98 = 2
    End Enum

    ''' <summary>
    ''' Declared out of numeric order: IS_INFO 0, IS_WARNING 1, IS_ERROR 2, then IS_STATS 5, IS_DATA
    ''' 6 and IS_DEBUG 7. The values 3 and 4 are unused, and IS_INFO is what an unset variable
    ''' holds.
    ''' </summary>
    Enum LS_DEBUG_TYPE
        IS_ERROR = 2
        IS_WARNING = 1
        IS_STATS = 5
        IS_INFO = 0
        IS_DATA = 6
        IS_DEBUG = 7
    End Enum

    ''date selection mode
    Enum LS_CAL_DATE
        ''' <summary>
        ''' FOR_CLEAR is -1 and 2 is unused. For the weekday modes, subtracting 10 gives 1 for
        ''' Sunday through 7 for Saturday, the Sunday-first numbering of the Visual Basic Weekday
        ''' function. Because IS_WEEKDAY_START and IS_WEEKDAY_END equal 11 and 17, a value v is a
        ''' weekday mode when 11 &lt;= v &lt;= 17; for example, 14 is Wednesday.
        ''' </summary>
        FOR_CLEAR = -1
        IS_FIXED = 0
        IS_TODAY = 1
        IS_CURRENT_MONTH = 3
        IS_1ST_DAY_CURRENT_MONTH = 4
        IS_WEEKDAY_START = 11 'weekday mode is 10 + DATE_TYPE value
        IS_WEEKDAY_END = 17
        IS_WEEKDAY_SUN = 11
        IS_WEEKDAY_MON = 12
        IS_WEEKDAY_TUE = 13
        IS_WEEKDAY_WED = 14
        IS_WEEKDAY_THU = 15
        IS_WEEKDAY_FRI = 16
        IS_WEEKDAY_SAT = 17
    End Enum


    '********* Fenteno Attributes Structures and Fields *******************************
    Enum LS_FILE_ATTRIBUTE_TYPE
        ''' <summary>
        ''' No member is 0, so a freshly declared AttributeType field holds no valid type until it
        ''' is set.
        ''' </summary>
        AttrNumber = 1
        AttrString = 2
        AttrDate = 3
    End Enum
    ''' <summary>
    ''' As a Structure, this is copied on assignment, so changing a copy taken out of an Item array
    ''' leaves the array element as it was.
    ''' </summary>
    Structure LS_FILE_TREE_NODE_ATTRIBUTE_STRUCT
        Dim Category As Integer
        Dim AttrID As Integer
        Dim Code As String
        Dim AttributeType As LS_FILE_ATTRIBUTE_TYPE
        Dim Description As String
        Dim ChildCount As Integer
    End Structure
    ''' <summary>
    ''' Item has no size at declaration, so it is Nothing until ReDim; Count and Max are separate
    ''' integers that the code filling Item has to keep in step with its length. Copying the
    ''' structure copies only the array reference, so both copies share the same Item elements.
    ''' </summary>
    Structure LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As LS_FILE_TREE_NODE_ATTRIBUTE_STRUCT
    End Structure

    ''' <summary>
    ''' Value is Object, so it can hold a boxed number, a string or a date; AttrID is the only thing
    ''' that links it to an attribute definition.
    ''' </summary>
    Structure LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_ITEM_STRUCT
        Dim NodeID As Integer
        Dim AttrID As Integer
        Dim Value As Object
    End Structure

    ''' <summary>
    ''' Same Count, Max and Item() layout as LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs, with the same
    ''' Nothing-until-ReDim and shared-array-on-copy behaviour.
    ''' </summary>
    Structure LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_ITEM_STRUCT
    End Structure


    ''' <summary>
    ''' No explicit values, so EqualTo is 0 through IsOR at 8, and a new filter item's Conditional
    ''' starts as EqualTo. IsAND and IsOR share this list with the comparisons.
    ''' </summary>
    Enum LS_FILE_ATTRIBUTE_FILTER_CONDITION
        EqualTo
        LessThanEqualTo
        LessThan
        GreaterThanEqualTo
        GreaterThan
        NotEqualTo
        LikeValue
        IsAND
        IsOR
    End Enum
    ''' <summary>
    ''' Unlike the value item, this keeps its own AttributeType beside Value, so each condition
    ''' holds both the value and the type it is given as.
    ''' </summary>
    Structure LS_FILE_ATTRIBUTE_FILTER_ITEM_STRUCT
        Dim AttrID As Integer
        Dim AttributeType As LS_FILE_ATTRIBUTE_TYPE
        Dim Value As Object
        Dim Conditional As LS_FILE_ATTRIBUTE_FILTER_CONDITION
    End Structure
    ''' <summary>
    ''' Same Count, Max and Item() layout as the other list structures, plus a Name for the filter.
    ''' </summary>
    Structure LS_FILE_ATTRIBUTE_FILTER_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Name As String
        Dim Item() As LS_FILE_ATTRIBUTE_FILTER_ITEM_STRUCT
    End Structure

    ''' <summary>
    ''' Implicit values run from Success 0 to TreeNodeNotFound 7, so an unset variable reads as
    ''' Success, and a Function of this type that exits without setting its result returns Success.
    ''' </summary>
    Enum LS_FILE_CHECKOUT
        Success
        PermissionDenied
        CheckOutByAnotherUser
        CheckOutByCurrentUser
        FileNotCheckOut
        GeneralError
        FileNotFound
        TreeNodeNotFound
    End Enum

    Enum LS_ENTER_RANGE
        ''' <summary>
        ''' Values start at 1, so 0 is no mode.
        ''' </summary>
        AS_CODES = 1
        AS_NUMBERS = 2
        AS_DATES = 3
        AS_TIME = 4
    End Enum

    '********** Vision Language Codes (OS) ********************************************

    Enum LS_LOCALE
        ''' <summary>
        ''' Most values run consecutively from &amp;H1 to &amp;H57, with a few at &amp;H1001 to
        ''' &amp;H1010, such as SENGLANGUAGE, STIMEFORMAT and SABBREVMONTHNAME13. NOUSEROVERRIDE is
        ''' the top bit alone, so Or-ing it with another member keeps that member's low bits:
        ''' SDECIMAL Or NOUSEROVERRIDE is &amp;H8000000E, which is negative as an Integer.
        ''' </summary>
        ILANGUAGE = &H1 '  use as a string
        SLANGUAGE = &H2
        SENGLANGUAGE = &H1001
        SABBREVLANGNAME = &H3
        SNATIVELANGNAME = &H4
        ICOUNTRY = &H5
        SCOUNTRY = &H6
        SENGCOUNTRY = &H1002
        SABBREVCTRYNAME = &H7
        SNATIVECTRYNAME = &H8
        IDEFAULTLANGUAGE = &H9
        IDEFAULTCOUNTRY = &HA
        IDEFAULTCODEPAGE = &HB
        SLIST = &HC      ' use as a string
        IMEASURE = &HD
        SDECIMAL = &HE
        STHOUSAND = &HF
        SGROUPING = &H10
        IDIGITS = &H11
        ILZERO = &H12
        SNATIVEDIGITS = &H13
        INEGNUMBER = &H1010
        SCURRENCY = &H14
        SINTLSYMBOL = &H15
        SMONDECIMALSEP = &H16
        SMONTHOUSANDSEP = &H17
        SMONGROUPING = &H18
        ICURRDIGITS = &H19
        IINTLCURRDIGITS = &H1A
        ICURRENCY = &H1B
        INEGCURR = &H1C
        SDATE = &H1D
        STIME = &H1E
        SSHORTDATE = &H1F
        SLONGDATE = &H20
        STIMEFORMAT = &H1003
        IDATE = &H21
        ILDATE = &H22
        ITIME = &H23
        ICENTURY = &H24
        ITLZERO = &H25
        IDAYLZERO = &H26
        IMONLZERO = &H27
        S1159 = &H28
        S2359 = &H29
        SDAYNAME1 = &H2A
        SDAYNAME2 = &H2B
        SDAYNAME3 = &H2C
        SDAYNAME4 = &H2D
        SDAYNAME5 = &H2E
        SDAYNAME6 = &H2F
        SDAYNAME7 = &H30
        SABBREVDAYNAME1 = &H31
        SABBREVDAYNAME2 = &H32
        SABBREVDAYNAME3 = &H33
        SABBREVDAYNAME4 = &H34
        SABBREVDAYNAME5 = &H35
        SABBREVDAYNAME6 = &H36
        SABBREVDAYNAME7 = &H37
        SMONTHNAME1 = &H38
        SMONTHNAME2 = &H39
        SMONTHNAME3 = &H3A
        SMONTHNAME4 = &H3B
        SMONTHNAME5 = &H3C
        SMONTHNAME6 = &H3D
        SMONTHNAME7 = &H3E
        SMONTHNAME8 = &H3F
        SMONTHNAME9 = &H40
        SMONTHNAME10 = &H41
        SMONTHNAME11 = &H42
        SMONTHNAME12 = &H43
        SABBREVMONTHNAME13 = &H100F
        SABBREVMONTHNAME1 = &H44
        SABBREVMONTHNAME2 = &H45
        SABBREVMONTHNAME3 = &H46
        SABBREVMONTHNAME4 = &H47
        SABBREVMONTHNAME5 = &H48
        SABBREVMONTHNAME6 = &H49
        SABBREVMONTHNAME7 = &H4A
        SABBREVMONTHNAME8 = &H4B
        SABBREVMONTHNAME9 = &H4C
        SABBREVMONTHNAME10 = &H4D
        SABBREVMONTHNAME11 = &H4E
        SABBREVMONTHNAME12 = &H4F
        SPOSITIVESIGN = &H50
        SNEGATIVESIGN = &H51
        IPOSSIGNPOSN = &H52
        INEGSIGNPOSN = &H53
        IPOSSYMPRECEDES = &H54
        IPOSSEPBYSPACE = &H55
        INEGSYMPRECEDES = &H56
        INEGSEPBYSPACE = &H57
        NOUSEROVERRIDE = &H80000000
    End Enum

End Class

''' <summary>
''' Public fields only, with no behaviour: the strings start as Nothing and the flags and Seconds
''' start at False and 0, so a caller sets just the fields it needs.
''' </summary>
Public Class csEngineFormSystemWarning
    Public ProductName As String
    Public DetailedMessage As String
    Public ComputerName As String
    Public DontShowAgain As Boolean = False
    Public AlwaysOnTop As Boolean = False
    Public Version As String
    Public Seconds As Integer = 0
    Public IsWarning As Boolean = False
End Class

''' <summary>
''' Friend, so only code in this assembly can use it; it carries a product name and message text.
''' </summary>
Friend Class csEngineFormDebug
    Public ProductName As String
    Public DetailedMessage As String
End Class

''' <summary>
''' Each field below is created by its initializer, and Visual Basic runs those before the
''' constructor body, so every subsystem object exists when New starts calling Initialize.
''' </summary>
Public Class csEnginePublic

    ''' <summary>
    ''' One csEngineBase per csEnginePublic; Friend keeps it out of reach of other assemblies, which
    ''' reach engine state through the public subsystem fields.
    ''' </summary>
    Friend EngineBase As New csEngineBase

    Public System As New csSystem
    Public User As New csUser
    Public Client As New csClient
    Public Library As New csLibrary
    Public Connection As New csConnection
    Public Language As New csLanguage
    Public Config As New csConfig
    Public Script As New csScript
    Public Debug As New csDebug
    Public Server As New csServer
    Public ReportPrdDate As New csReportPrdDate
    Public Options As New csOptions
    Public Setup As New csSetup
    Public SercurityView As New csSercurityView
    Public Dictionary As New csDictionary
    Public Parms As New csParms
    Public TreeHierarchy As New csTreeHierarchy
    Public FileAttribute As New csFileAttribute
    Public EMailPopulator As New csEMailPopulator

    ''' <summary>
    ''' Building a second csEnginePublic creates a fresh EngineBase and fresh subsystems, so two
    ''' instances share no state through them.
    ''' </summary>
    Public Sub New()
        'this should only be called at startup for Agora applications
        Me.System.Initialize(EngineBase)
        User.Initialize(EngineBase)
        Client.Initialize(EngineBase)
        Library.Initialize(EngineBase)
        Connection.Initialize(EngineBase)
        Language.Initialize(EngineBase)
        Config.Initialize(EngineBase)
        Script.Initialize(EngineBase)
        Debug.Initialize(EngineBase)
        Server.Initialize(EngineBase)
        ReportPrdDate.Initialize(EngineBase)
        SercurityView.Initialize(EngineBase)
        Dictionary.Initialize(EngineBase)
        TreeHierarchy.Initialize(EngineBase)
        FileAttribute.Initialize(EngineBase)
        EMailPopulator.Initialize(EngineBase)
    End Sub

End Class
