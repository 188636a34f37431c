''' <summary>
''' Holds the engine's shared constants, its process-wide state fields and the nested record types
''' those fields are built from. The records cover system control, connection lists, the current
''' user, serial data, the dictionary, lookups, security views and window control. The fields are
''' instance members of one class derived from csEngineConstants, so every part of the engine
''' holding the same instance reads and writes the same state. Most record types are value
''' structures whose arrays start as Nothing; those with an Initialize method need it called before
''' their arrays are indexed, and only some parent Initialize methods cascade into their children.
''' The system control block and the serial block are classes created with New, so copies of those
''' fields point at one shared object.
''' </summary>
Public Class csEngineBaseGlobals
    Inherits csEngineConstants

#Region "Constants"

    'Common Constants
    Public Const LS_PRODUCT_NAME As String = "Vision"
    Public Const LS_SERVER_REG_AUTO_UPDATE_TAG As String = "AGAUTOUPDATEDIR"
    Public Const LS_SERVER_REG_DEF_SUPER_USER_TAG As String = "AGSYS-DefSuperUser"
    Public Const LS_INCLUDE_FILE_TAG As String = "{IncludeFile}"
    Public Const LE_BANG As String = "!"

#End Region

#Region "General Structures"

    ''' <summary>
    ''' Created with New because RENVEREX_SYSTEM_CONTROL_STRUCT is a class, but its Initialize still
    ''' has to run to size AppModulesVisible and give SessionIdThread a value.
    ''' </summary>
    Friend ec As New RENVEREX_SYSTEM_CONTROL_STRUCT
    ''' <summary>
    ''' PassWin is a value field, so its arrays stay Nothing until PassWin.Initialize runs.
    ''' </summary>
    Friend PassWin As RENVEREX_WINDOW_CONTROL_STRUCT
    ''' <summary>
    ''' Lang.Item is Nothing until Lang.Initialize runs, which gives language slots 0 to 15.
    ''' </summary>
    Friend Lang As RENVEREX_LANGUAGE_STRUCT

    ''' <summary>
    ''' '~' is code 126, the last printable ASCII character, so under ordinal comparison "~~" sorts
    ''' after any printable-ASCII string that does not itself begin with "~~".
    ''' </summary>
    Public Const LE_LAST_ASCII As String = "~~"
    ''' <summary>
    ''' 24-hour clock to the minute with seconds dropped, so two times within the same minute format
    ''' to identical text.
    ''' </summary>
    Public Const LE_DATE_MASK As String = "yyyy-MM-dd HH:mm"
    ''' <summary>
    ''' Not a constant and has no initializer, so it holds the default Date value unless code
    ''' assigns it.
    ''' </summary>
    Public LE_DATE_IS_NULL As Date
    Public Const LE_TAG_REPLACE_FONT As String = "//R"
    Public Const LE_TAG_REF_TEXT As String = "@"
    Public Const LE_TAG_REF_HELP As String = "//H"
    ''' <summary>
    ''' "//R" and "//H" both begin with this tag, so a test on LE_TAG_START alone cannot tell a font
    ''' replace or help reference from any other "//" tag.
    ''' </summary>
    Public Const LE_TAG_START As String = "//"
    Public Const LE_LANGUAGE_JET_ENGLISH_COL_OFFSET As Short = 2

    Friend jet As RENVEREX_JET_CONTROL_STRUCT

    'Connection platforms
    Public Const LS_CONNECTION_PLATFORM_MSSQL As String = "MS-SQL"
    ''' <summary>
    ''' Twenty platform names kept as plain text; "CACHE" is a substring of "VISION_CACHE", so only
    ''' an exact match, not a containment test, tells the two apart.
    ''' </summary>
    Public Const LS_CONNECTION_PLATFORM_MSOLAP As String = "MS-OLAP"
    Public Const LS_CONNECTION_PLATFORM_ORACLE As String = "ORACLE"
    Public Const LS_CONNECTION_PLATFORM_ACCESS As String = "ACCESS"
    Public Const LS_CONNECTION_PLATFORM_DBASE As String = "DBASE"
    Public Const LS_CONNECTION_PLATFORM_FOXPRO As String = "FOXPRO"
    Public Const LS_CONNECTION_PLATFORM_SYBASE As String = "SYBASE"
    Public Const LS_CONNECTION_PLATFORM_CACHE As String = "CACHE"
    Public Const LS_CONNECTION_PLATFORM_CONCORDE As String = "CONCORDE"
    Public Const LS_CONNECTION_PLATFORM_DB2 As String = "DB2"
    Public Const LS_CONNECTION_PLATFORM_BTRIEVE As String = "BTRIEVE"
    Public Const LS_CONNECTION_PLATFORM_RETRIEVE As String = "RETRIEVE"
    Public Const LS_CONNECTION_PLATFORM_PLUGIN As String = "PLUGIN"
    Public Const LS_CONNECTION_PLATFORM_MICROFOCUS As String = "MICROFOCUS"
    Public Const LS_CONNECTION_PLATFORM_XL As String = "XL"
    Public Const LS_CONNECTION_PLATFORM_TEXT As String = "TEXT"
    Public Const LS_CONNECTION_PLATFORM_MISAG As String = "MISAG"
    Public Const LS_CONNECTION_PLATFORM_MYSQL As String = "MYSQL"
    Public Const LS_CONNECTION_PLATFORM_OTHER As String = "OTHER"
    Public Const LS_CONNECTION_PLATFORM_VISION_CACHE As String = "VISION_CACHE"

    ''' <summary>
    ''' Each update item carries an Action; a fresh item's Action is 0, which is IS_LEAVE_ALONG.
    ''' </summary>
    Friend curcon_update As RENVEREX_CONNECTION_UPDATE_STRUCT

    Public Const LS_BRAND_ID_VISION_DEFAULT As Short = 1

    ''' <summary>
    ''' curcon.Item is Nothing until it is ReDim'd, and each item then needs its own Initialize to
    ''' size TransactionLimit, GraphicsIconFileName and ProductFlags and to create db.
    ''' </summary>
    Friend curcon As RENVEREX_CONNECTION_MANAGER_STRUCT
    ''' <summary>
    ''' The LE_SERVER_REG enum below gives lengths named for this record's KeyID and Dtext1 to
    ''' Dtext4 fields.
    ''' </summary>
    Friend curServerReg As RENVEREX_SERVER_REGISTER_STRUCT

    'User registry tags
    Friend Const LE_USER_REG_LOG_FILE_STATE_TAG As String = "AGSYS-Logging"
    Friend Const LE_USER_REG_LOG_FILE_TAG As String = "AGULOG-"
    Friend Const LE_USER_REG_LOG_TAG As String = "AGLXG-"
    ''' <summary>
    ''' This tag and LE_USER_REG_PROFILE_TAG1 share the "AGUSR-" start, so a key search on that
    ''' start alone returns both kinds of entry.
    ''' </summary>
    Friend Const LE_USER_REG_NAME_DEFINE_TAG As String = "AGUSR-DEF-"
    Friend Const LE_USER_REG_NAME_DEFINE_EXTENSION_TAG As String = "AGUE"
    Friend Const LE_USER_PROFILE_CODE_SUPER As String = "Super"
    Friend Const LE_USER_PASSWORD_MANDATORY_TAG As String = "{PM}"
    ''' <summary>
    ''' "{PM}", "{PX}" and "{PF}" are closed tags, while "{EP", "{PL:" and "{CR:" have no closing
    ''' brace.
    ''' </summary>
    Friend Const LE_USER_PASSWORD_EXPIRY_DAYS_TAG As String = "{EP"
    Friend Const LE_USER_PASSWORD_COMPLEX_TAG As String = "{PX}"
    Friend Const LE_USER_PASSWORD_FORCE_CHANGE_TAG As String = "{PF}"
    Friend Const LE_USER_PASSWORD_MIN_LENGTH_TAG As String = "{PL:"
    Friend Const LE_USER_CRC_TAG As String = "{CR:"
    Friend Const LE_USER_PASSWORD_MIN_LENGTH As Short = 4
    Friend Const LE_USER_REG_INT_SECURITY_DEFINE_TAG As String = "AGUIS-"
    Friend Const LE_USER_REG_INT_SECURITY_SEP_TAG As String = "<(("
    Friend Const LE_USER_REG_PROFILE_TAG1 As String = "AGUSR-PF1-"
    Friend Const LE_USER_REG_PROFILE_TAG2 As String = "AGUS1-"
    Friend Const LE_USER_REG_PROFILE_TABLE_ACCESS_INTERNAL_CODE As String = "AGUT"
    Friend Const LE_USER_REG_PROFILE_TABLE_ACCESS_USER_CODE As String = "AGUI"
    Friend Const LE_USER_REG_PROFILE_TABLE_ACCESS_USER_OPTIONS As String = "AGUO"
    Friend Const LE_USER_REG_REMOTE_SEC As String = "AG-R-"
    Friend Const LE_USER_REG_REMOTE_SEC_GROUP As String = "AG-G-"
    Friend Const LE_USER_REG_REMOTE_SEC_GLOBAL As String = "AG-RGLOB-1"
    Friend Const LE_USER_REG_COUNT_PER_SECTION_TAG As String = "RMT"

    'Serial registry tags
    Friend Const LE_SERIAL_REG_PREFIX_TAG As String = "AGSX"
    ''' <summary>
    ''' All six serial tags here begin with LE_SERIAL_REG_PREFIX_TAG ("AGSX"), so a search on that
    ''' prefix alone also matches demo, module, user allocation and sync keys; the three sync tags
    ''' further share "AGSXK".
    ''' </summary>
    Friend Const LE_SERIAL_REG_DEMO_TAG As String = "AGSXD-"
    Friend Const LE_SERIAL_REG_MODULE_TAG As String = "AGSXM-"
    Friend Const LE_SERIAL_REG_USER_ALLOC_TAG As String = "AGSXU-"
    Friend Const LE_SERIAL_REG_SYSTEM_SNYC_KEY_TAG As String = "AGSXKVS-"
    Friend Const LE_SERIAL_REG_SYSTEM_SNYC_LOCID_TAG As String = "AGSXKLID-"
    Friend Const LE_SERIAL_REG_SYSTEM_SNYC_UID_TAG As String = "AGSXKUID-"

    ''' <summary>
    ''' CurUser.ProfileEnables is Nothing until CurUser.Initialize runs, which also sets Code to an
    ''' empty string so string members called on it do not hit a null reference.
    ''' </summary>
    Friend CurUser As RENVEREX_CURRENT_USER_STRUCT
    Friend lsdesktop As LS_DESKTOP_SETTINGS

    ''' <summary>
    ''' This bound is used both by the VBFixedArray attribute and by the ReDim in
    ''' RENVEREX_LOOKUP_CUSTOM_STRUCT, so after Initialize Value runs 0 to 50 (51 slots), and
    ''' changing this constant changes both.
    ''' </summary>
    Public Const RENVEREX_LOOKUP_CUSTOM_MAX As Short = 50
    Friend CurLookupCust As RENVEREX_LOOKUP_CUSTOM_STRUCT

    Friend curdict As LS_DICT_MAIN_STRUCT
    ''' <summary>
    ''' Same type as curdict; assigning one LS_DICT_MAIN_STRUCT to another copies its scalar fields,
    ''' but Item is an array reference, so both values share the same elements until one of them is
    ''' ReDim'd.
    ''' </summary>
    Friend curdict_Clear As LS_DICT_MAIN_STRUCT
    Friend curreptpd As LS_REPORT_PERIOD_DATE_STRUCT
    Friend oEmailSettings As Object
    ''' <summary>
    ''' LS_ALCHEMY_SERIAL_STRUCT is a class, so New creates one instance here, and any variable
    ''' assigned from curSerialisation refers to that same object.
    ''' </summary>
    Friend curSerialisation As New LS_ALCHEMY_SERIAL_STRUCT

    'Security views
    Public Const LS_SERCURITY_VIEW_SEGMENT_COUNT As Short = 9
    ''' <summary>
    ''' Nine segments of 32 bits give 288 bit slots in all; positions 0 and 1 carry the names for
    ''' everyone and admin.
    ''' </summary>
    Public Const LS_SERCURITY_VIEW_SEGMENT_BITS As Short = 32
    Friend Const LS_SERCURITY_VIEW_REG_BIT_KEY_PREFIX_TAG As String = "AGSECV-1-"
    ''' <summary>
    ''' Both security view keys start with "AGSECV-" and differ at the digit that follows, so a
    ''' search on "AGSECV-1-" does not pick up the delete history key.
    ''' </summary>
    Friend Const LS_SERCURITY_VIEW_REG_DELETE_HISTORY_KEY_PREFIX_TAG As String = "AGSECV-0-DELETE_HISTORY"
    Friend Const LS_SERCURITY_VIEW_REG_BUFFER_SEP As String = "<|"
    Friend Const LS_SERCURITY_VIEW_REG_USER_CODE_TAG As String = "U]"
    Friend Const LS_SERCURITY_VIEW_REG_PROFILE_CODE_TAG As String = "P]"
    Public Const LS_SERCURITY_VIEW_SEGMENT_BIT_POS_EVERYONE As Short = 0
    Public Const LS_SERCURITY_VIEW_SEGMENT_BIT_POS_ADMIN As Short = 1
    Friend curSecView As LS_SERCURITY_VIEW_STRUCT

    ''' <summary>
    ''' A class rather than a structure, so ec is one shared object; this also allows field
    ''' initializers such as New EventLog and New csConnectionLibrary, which Visual Basic does not
    ''' allow on instance members of a structure.
    ''' </summary>
    Friend Class RENVEREX_SYSTEM_CONTROL_STRUCT

        Public Start As Integer
        Public Application As LS_APPLICATION
        Public AutoUpdateAlreadyDone As Boolean
        Public AppInstallDir As String
        Public SetupUpJetDBasePath As String
        Public DontShowMessageAgain As Boolean
        Public TranslationSuppress As Boolean
        Public Translation As LS_LANGUAGE
        Public TransFormFlag As Short
        Public TransSetWindowToForeground As Boolean
        Public ToolTip As String
        Public PassForm As System.Windows.Forms.Form
        Public LanguageDebug As Short
        Public LanguageDebugShutup As Short

        'Logging
        Public Logging As Boolean
        Public LoggingMemory As Boolean
        Public LoggingMemoryObject As Object
        Public LoggingUser As Boolean
        Public LoggingUserMaxDays As Integer
        Public LoggingFileNo As Short
        Public LoggingIndent As Short
        Public LoggingAlwaysOnTop As Boolean
        Public LoggingFile As String
        Public LoggingErrorCapture As Boolean
        Public LoggingErrorCaptureBuffer As String
        Public LogEvent As New System.Diagnostics.EventLog

        Public LastASCII As String
        ''' <summary>
        ''' VBFixedArray only tells the Visual Basic file functions how many elements to read or
        ''' write; it does not create the array, so AppModulesVisible is Nothing until Initialize
        ''' ReDims it to 0 to 101, giving 102 flags.
        ''' </summary>
        <VBFixedArray(101)> Public AppModulesVisible() As Boolean
        Public AppAlwaysTakesOneUserCount As Boolean
        Public MasterSettingsDirOnlyMode As Boolean
        Public LowLevelInstallInProgress As Boolean
        Public SilentRunning As Boolean
        Public SilentRunningErrorMessage As String
        Public WebServiceMode As Boolean
        Public SplashScreenSuppress As Boolean
        Public PeriodStart As Integer
        Public DefaultUserID As String
        Public AutoUpdateDirectory As String
        Public AutoUpdateIsForced As Boolean
        Public AutoUpdateDirectoryIsValid As Boolean
        Public Branding As RENVEREX_BRANDING_STRUCT
        Public SessionDir As RENVEREX_SESSION_DIR_STRUCT
        Public InstallNotComplete As Boolean
        Public InstallMode As Boolean
        Public SessionId As String
        Public SessionIdUserLogon As Decimal
        Public SessionIdThread As String
        Public SessionThreadIndex As Integer
        Public ConnectionFailure As Boolean
        Public dbLib As New csConnectionLibrary

        ''' <summary>
        ''' ReDim without Preserve, so calling this again clears every AppModulesVisible flag back
        ''' to False; each call also resets ConnectionFailure and gives SessionIdThread a fresh GUID
        ''' string.
        ''' </summary>
        Public Sub Initialize()
            ReDim AppModulesVisible(101)
            ConnectionFailure = False
            SessionIdThread = Guid.NewGuid.ToString
        End Sub

    End Class

    ''' <summary>
    ''' ColumnDesc and ColumnWidth are parallel arrays that Initialize sizes together to 0 to 10, so
    ''' an index valid in one is valid in the other.
    ''' </summary>
    Friend Structure RENVEREX_WINDOW_CONTROL_SQL_STRUCT

        Dim ConIndex As Short
        Dim SQLcmd As String
        Dim ReferenceCode As String
        Dim IsNumber As Boolean

        'NEW
        Dim ManualRefresh As Boolean

        'NEW - Used for finding Table Code & Table Desc Columns in language items.
        Dim LangRefActive As Boolean
        Dim LangRefTableCodeCol As Short
        Dim LangRefTableDescCol As Short

        'REPLACES OLD StringWinSQL Count
        Dim ColumnCount As Short
        'REPLACES OLD StringWinSQL Desc
        <VBFixedArray(10)> Dim ColumnDesc() As String
        <VBFixedArray(10)> Dim ColumnWidth() As Short
        'REPLACES OLD GetSQL
        Dim Active As Boolean

        Dim AllowLikeSearches As Boolean

        ''' <summary>
        ''' Called from RENVEREX_WINDOW_CONTROL_STRUCT.Initialize, so PassWin.SQL gets these arrays
        ''' when PassWin is initialized.
        ''' </summary>
        Public Sub Initialize()
            ReDim ColumnDesc(10)
            ReDim ColumnWidth(10)
        End Sub

    End Structure
    Friend Structure RENVEREX_WINDOW_CONTROL_OPTIONS_ITEMS_STRUCT

        <VBFixedArray(4)> Dim ColumnValue() As String

        ''' <summary>
        ''' Gives each row five values, 0 to 4; the options structure does not initialize its Item
        ''' rows, so each row needs its own call.
        ''' </summary>
        Public Sub Initialize()
            ReDim ColumnValue(4)
        End Sub

    End Structure
    Friend Structure RENVEREX_WINDOW_CONTROL_OPTIONS_STRUCT

        'Control
        Dim Cleared As Boolean
        Dim Select_Renamed As LS_OPTIONS

        'Layout of window.
        Dim ColumnCount As Short
        Dim ColumnCustomized As Boolean
        <VBFixedArray(4)> Dim ColumnItem() As RENVEREX_WINDOW_CONTROL_OPTIONS_COLUMN_HEADER_ITEMS_STRUCT

        'Data
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As RENVEREX_WINDOW_CONTROL_OPTIONS_ITEMS_STRUCT

        <VBFixedArray(3)> Dim Button() As String

        Dim SortDirection As LS_OPTIONS_SORT

        ''' <summary>
        ''' Sizes ColumnItem to 0 to 4 and Button to 0 to 3 but leaves Item as Nothing;
        ''' RENVEREX_WINDOW_CONTROL_STRUCT.Initialize does not call this, so PassWin.Options needs a
        ''' separate call.
        ''' </summary>
        Public Sub Initialize()
            ReDim ColumnItem(4)
            ReDim Button(3)
        End Sub

    End Structure
    Friend Structure RENVEREX_WINDOW_CONTROL_OPTIONS_COLUMN_HEADER_ITEMS_STRUCT

        Dim Width As Single
        Dim Description As String

    End Structure
    Friend Structure RENVEREX_WINDOW_CONTROL_STATUS_STRUCT

        Dim Count As Short
        Dim Opened As Boolean
        <VBFixedArray(10)> Dim Item() As RENVEREX_WINDOW_CONTROL_STATUS_ITEM_STRUCT

        ''' <summary>
        ''' Gives eleven status entries, 0 to 10; RENVEREX_WINDOW_CONTROL_STRUCT.Initialize calls
        ''' this.
        ''' </summary>
        Public Sub Initialize()
            ReDim Item(10)
        End Sub

    End Structure
    Friend Structure RENVEREX_WINDOW_CONTROL_STRUCT
        Dim LogonUserID As String
        Dim LogonStatus As LS_USER_LOGON
        Dim LogonTitle As String
        Dim LogonVersion As String
        Dim LogonDisplay As Short
        Dim LogonLabel1 As String
        Dim LogonLabel2 As String

        Dim LogonNoUserCount As Boolean

        Dim CodeStatus As Short
        Dim CodeMuliSelect As Short
        Dim CodeList As LS_GENERAL_LIST_STRUCT2
        Dim CodeMode As Short
        Dim CodeTitle As String
        Dim CodeFrom As String
        Dim CodeTo As String
        <VBFixedArray(15)> Dim CodeFrom2() As String
        <VBFixedArray(15)> Dim CodeTo2() As String
        Dim CodeExtended As Short
        Dim CodeGroup As String
        Dim CodeEnum As Short


        'NEW - Varible Length Code with Description Window.
        Dim TextBoxWidth As Integer

        Dim ForceCode As String
        Dim ForceDesc As String

        Dim Options As RENVEREX_WINDOW_CONTROL_OPTIONS_STRUCT

        'NEW - Used for Editor form only. CanDelete
        Dim CodeComment1 As String
        Dim CodeComment2 As String

        'NEW - Used for Editor form only. Code DoesNotExistInLibrary.
        'Also used like this in General Browser form. This is used in the UpdateLibraryNot().
        Dim DebugCancelled As Boolean
        Dim DebugDisabled As Boolean

        'NEW - For handling password lookups.
        Dim CodeIsPassword As Boolean

        'General BrowserForm Filter
        Dim BrowseFilter As String
        Dim BrowseTitle As String
        Dim BrowseComment As String
        Dim BrowseFileName As String
        Dim BrowseStatus As Short
        Dim BrowseStraightAway As Boolean
        Dim BrowseFlags As Integer
        Dim BrowseSaveFile As Boolean

        Dim Status As RENVEREX_WINDOW_CONTROL_STATUS_STRUCT

        '*************************************************************
        '*    Used to mimic reference code variant system
        '*************************************************************
        Dim VariantFrom As Object
        Dim VariantTo As Object
        '*************************************************************

        '*************************************************************
        '*    Used for CustomLookup()
        '*************************************************************
        <VBFixedArray(2)> Dim CustLookUpTitle() As String
        <VBFixedArray(2)> Dim CustLookUpCol() As Integer   'Array of columns which a user is allowed to search on in a custom lookup.
        '*************************************************************

        '*************************************************************
        '*    Search objects
        '*************************************************************
        Dim SearchText As String
        Dim SearchMatchCase As Short
        '*************************************************************
        Dim DictionaryStatus As Short
        Dim DictionaryCode As String

        'Used for SqLiteLookup. QV.
        Dim SQL As RENVEREX_WINDOW_CONTROL_SQL_STRUCT

        Dim MessageWindowCount As Integer
        Dim MessageWindowDone As Boolean

        ''' <summary>
        ''' Sizes CodeFrom2 and CodeTo2 to 0 to 15 and both custom lookup arrays to 0 to 2, then
        ''' cascades into Status and SQL; Options is not initialized here.
        ''' </summary>
        Public Sub Initialize()
            ReDim CodeFrom2(15)
            ReDim CodeTo2(15)
            Status.Initialize()
            ReDim CustLookUpTitle(2)
            ReDim CustLookUpCol(2)
            SQL.Initialize()
        End Sub

    End Structure

    Friend Structure RENVEREX_LANGUAGE_STRUCT


        Dim Default_Renamed As Short
        Dim FontProblem As Short

        <VBFixedArray(15)> Dim Item() As RENVEREX_LANGUAGE_ITEM_STRUCT
        ''' <summary>
        ''' ReDim without Preserve, so any language entries already loaded are dropped.
        ''' </summary>
        Public Sub Initialize()
            ReDim Item(15)
        End Sub
    End Structure

    ''' <summary>
    ''' Code stays Nothing until something ReDims it; Count and Max are plain Integers with no link
    ''' to its length.
    ''' </summary>
    Friend Structure LS_GENERAL_LIST_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Code() As String
    End Structure

    ''' <summary>
    ''' Code1 and Code2 are separate arrays with no shared sizing, so resizing one leaves the other
    ''' as it was.
    ''' </summary>
    Friend Structure LS_GENERAL_LIST_STRUCT2
        Dim Count As Integer
        Dim Max As Integer
        Dim Code1() As String
        Dim Code2() As String
    End Structure

    Public Structure LS_DESKTOP_SETTINGS
        Dim Initialized As Short
        Dim MenuFontSize As Single
        Dim StatusFontSize As Single
        Dim MessageFontSize As Single
        Dim CaptionFontSize As Single
        Dim SMCaptionFontSize As Single
        Dim IconFontSize As Single
    End Structure

#End Region

#Region "Alchemy Structures"
    Friend Structure LE_ALCHEMY_PRODUCT_RESERVE_ITEM_STRUCT
        Dim Code As String
        Dim Description As String
        Dim Buffer As String
        Dim Reverse1 As Boolean
        Dim Reverse2 As Boolean
        Dim Reverse3 As Date
        <VBFixedArray(9)> Dim Reserve4() As Object

        ''' <summary>
        ''' Gives Reserve4 ten Object slots, 0 to 9, each starting as Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim Reserve4(9)
        End Sub

    End Structure
    Friend Structure LE_ALCHEMY_PRODUCT_STRUCT

        Dim Code As String
        Dim Description As String
        Dim Version As String
        Dim Platforms As String
        Dim SerialIndex As Integer
        Dim Author As String
        Dim TreeLevel As Integer
        Dim DSN As String
        Dim Database As String
        Dim User As String
        Dim Password As String
        Dim Timeout As Integer
        Dim Comments As String

        Dim Compiled As Date

        Dim ProtectPassword As String

        Dim SqlInitialisation As String
        Dim SqlTerminate As String
        Dim SqlControlTags As String
        Dim SqlUserLookup As String
        Dim SqlTableCheck As String

        Dim HelpFile As String

        Dim BaseVersion As String

        Dim Reserve3 As Date

        Dim Reserve4 As Integer

        Dim Resever5 As LE_ALCHEMY_PRODUCT_RESERVE_STRUCT
        <VBFixedArray(19)> Dim Reserve6() As Object

        ''' <summary>
        ''' Sizes only Reserve6, to twenty slots (0 to 19); the nested Resever5 list has no
        ''' Initialize of its own, so its Item array stays Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim Reserve6(19)
        End Sub

    End Structure

    Public Structure LS_ALCHEMY_GENERAL_HEADER_FILE_STRUCT
        Dim HeaderTag As String
        Dim FileType As String
        Dim ProductCode As String
        Dim ProductDescription As String
        Dim DateStamp As Date
        Dim Buffer As String
        Dim RecordCount As Integer
        Dim Reserve1 As Object
        Dim Reserve2 As Object
    End Structure

    Friend Structure LS_ALCHEMY_MODULE_FILE_ITEM_STRUCT
        Dim Id As Integer
        Dim Description As String
        Dim ControlTag As String
        Dim ProductIDScript As String
        Dim Password As String
        Dim Attributes As String
        Dim Comments As String
        Dim Reserved1 As Object
        Dim Reserved2 As Object
        Dim Reserved3 As Date
    End Structure

    ''' <summary>
    ''' Item has no Initialize here, and Count is kept apart from the array's real length.
    ''' </summary>
    Friend Structure LS_ALCHEMY_MODULE_FILE_STRUCT
        Dim Count As Integer
        Dim Item() As LS_ALCHEMY_MODULE_FILE_ITEM_STRUCT
        Dim Reserved1 As Object
        Dim Reserved2 As Object
        Dim Reserved3 As Object
        Dim Reserved4 As Object
        Dim Reserved5 As Object
        Dim Reserved6 As Object
        Dim Reserved7 As Date
        Dim Reserved8 As Date
        Dim Reserved9 As String
    End Structure

    Friend Structure LS_ALCHEMY_PRODUCT_SYNC_FILE_STRUCT
        Dim UniqueID As Double
        Dim Counter As Decimal
        Dim Updated As Date
        Dim Reserved2 As Date
        Dim LicenseeNo As String
        Dim Reserved4 As Object
        Dim Reserved5 As Object
    End Structure
#End Region

#Region "Connection Structures"
    Friend Structure RENVEREX_CONNECTION_MANAGER_ITEM_SERIAL_MODULES_ITEM_STRUCT
        Dim Description As String
        Dim ModuleId As Short
        Dim SerialKey As String
        Dim SerialKeyInvalid As Boolean
        Dim ControlTag As String
        Dim ExpiryDate As Date

        'NEW - Remapping
        Dim SoftwareSupplier As String
        Dim AuthorProductRegistration As String
        Dim ProductIDScript As String
        Dim Password As String
        'NEW - System/User Objects/Tables Mapping
        Dim UserMax() As Integer
        Dim UserCurrent() As Integer

        'This is the expiry date on each separate section...
        Dim AppExpiryDate() As Date

        'This is to give a module the option of saying...
        'This module should be used on a concurrent access type, rather than named/licensed users 
        Dim UserConcurrentMode As Boolean

        'This options tells the User allocation section whether or not to suppress displaying this module.
        Dim UserAllocSuppress As Boolean
        Dim UserAllocUnlimited As Boolean


        ' Eg  B-1-C-8,C-2-D-5-3
        Dim Attributes As String

        'Sub Modules
        Dim SubModuleEnabled() As Boolean

        Dim MapsToApplication As LS_APPLICATION

        'Used in TestConnection and LicenseeDetails forms.
        Dim Licensee As String
        Dim LicenseeNo As String
        'New - Branding
        Dim BrandID As Integer

        'NEW - Part of serial details 
        Dim WarningNoOfDays As Integer

        Dim AccessDenied As Boolean
        Dim AccessDeniedToUser As Boolean
        Dim Expired As Boolean
        Dim ExpiresSoon As Boolean
        Dim ExpiresSoonDays As Integer
        ''' <summary>
        ''' The user and expiry slots run to the highest application code (the serial keys fill 1 to
        ''' 20), and bound 40 gives 41 sub-module flags. All four arrays are Nothing until this runs.
        ''' </summary>
        Public Sub Initialize()
            ReDim UserMax(LS_APPLICATION_HIGHEST)
            ReDim UserCurrent(LS_APPLICATION_HIGHEST)
            ReDim AppExpiryDate(LS_APPLICATION_HIGHEST)

            ReDim SubModuleEnabled(40)
        End Sub

    End Structure
    Friend Structure RENVEREX_CONNECTION_MANAGER_ITEM_STRUCT

        Dim ProductCode As String
        Dim ProductDesc As String
        Dim Author As String
        Dim SubConnection As RENVEREX_CONNECTION_MANAGER_ITEM_SUB_CONNECTION_STRUCT
        Dim Compiled As Date


        'NEW - Attempted to replace single instance of Compiled date with tow copies.
        'This is because it is necessary to compare MergeCompiled date with the 
        'Compiled date of previous connection.
        Dim Compiled2 As Date
        Dim CompiledMerge As Date
        Dim CompiledMerge2 As Date

        Dim Version As String
        Dim Platforms As String
        Dim MaxTreeLevel As Short
        Dim Visible As Boolean

        'NEW - This feature will be used by...
        '1) DeveloperPlatform - For enabling/disabling connections.
        '2) ConnectionManagement.
        Dim Enabled As Boolean

        'Database Definition
        Dim DSN As String
        Dim Database As String
        Dim UserID As String
        Dim Password As String
        Dim QueryTimeOut As Integer
        Dim ConvertOEMtoANSI As Boolean

        Dim Engine As csEngineConstants.LS_CONNECTION
        Dim EngineName As String

        Dim UseAsPrimary As Boolean

        Dim Serial As RENVEREX_CONNECTION_MANAGER_ITEM_SERIAL_STRUCT

        Dim ConnectionDataDirectory As String

        'NEW - This is a variable that holds the highest 
        'connection version that can be used to read/write.
        'It should be set to the client installation for 
        'which the connection is compatible.
        Dim BaseVersion As String

        Dim Status As LS_CONNECTION_STATUS

        Dim TransactionLimit() As Integer

        Dim ErrorMessage As String

        Dim HelpFile As String

        Dim Directory As String

        Dim SQL As RENVEREX_CONNECTION_MANAGER_ITEM_SQL_STRUCT

        Dim Scripting As RENVEREX_CONNECTION_MANAGER_ITEM_SCRIPTING_STRUCT

        Dim db As csConnectionDetails
        ' New Graphics for connection defs
        Dim GraphicsIconFileName() As String
        Dim GraphicsLogoFileName As String
        Dim MergePresent As Boolean

        'STORED IN Memory.
        Dim PlugInObject As Object
        Dim PlugInIsOpen As Boolean

        'Used Flags (06/07/2004).
        Dim ProductFlags() As Boolean

        Dim Extension As RENVEREX_CONNECTION_MANAGER_EXTENSION_FENTENO_ITEM_STRUCT

        ''' <summary>
        ''' Allocates TransactionLimit (0 to 5), GraphicsIconFileName (0 to 2) and ProductFlags (0
        ''' to 10) and gives db a new csConnectionDetails; Serial.Modules.Item is not sized here,
        ''' and neither are its items' own arrays.
        ''' </summary>
        Public Sub Initialize()
            ReDim TransactionLimit(5)
            ReDim GraphicsIconFileName(2)

            ReDim ProductFlags(10)

            db = New csConnectionDetails
        End Sub

    End Structure
#End Region

#Region "User Structures"
    Friend Structure RENVEREX_CURRENT_USER_STRUCT


        Dim CurrentSet As LE_CURRENT_RECORD

        Dim ErrorOccured As Boolean

        Dim Code As String
        Dim Description As String
        Dim Password As String

        Dim PasswordIsMandatory As Boolean
        Dim PasswordExpiresAfterDays As Integer
        Dim PasswordExpiryDate As Date
        Dim PasswordMinLength As Integer
        Dim PasswordComplex As Boolean
        Dim PasswordForceChange As Boolean


        Dim FailedCRC As Boolean

        Dim ProfileCode As String
        Dim ProfileDescription As String
        ''' <summary>
        ''' After Initialize this runs 0 to 139, giving 140 profile flags.
        ''' </summary>
        <VBFixedArray(139)> Dim ProfileEnables() As Boolean

        Dim Killed As Boolean

        Dim RemoteSecurity As RENVEREX_CURRENT_USER_REMOTE_SECURITY_STRUCT
        Dim RemoteSecurityGroup As RENVEREX_CURRENT_USER_REMOTE_SECURITY_GROUP_STRUCT

        Public Sub Initialize()
            ReDim ProfileEnables(139)
            Code = ""
        End Sub

    End Structure
    Friend Structure RENVEREX_CURRENT_USER_REMOTE_SECURITY_GROUP_STRUCT
        Dim Code As String
        Dim Description As String
        Dim AdministratorRights As Boolean
    End Structure
    Friend Structure RENVEREX_CURRENT_USER_REMOTE_SECURITY_STRUCT
        Dim Name As String
        Dim Password As String
        Dim UserGroup As String
    End Structure
#End Region

#Region "Lookup Structures"
    Friend Structure RENVEREX_LOOKUP_CUSTOM_STRUCT
        'When ever a lookup is required on any table, the data in that table
        'is copied to this structure. QV. InitialiseCustomLookup()
        Dim CurrentSet As LE_CURRENT_RECORD
        Dim Count As Short
        <VBFixedArray(RENVEREX_LOOKUP_CUSTOM_MAX)> Dim Value() As Object
        Public Sub Initialize()
            ReDim Value(RENVEREX_LOOKUP_CUSTOM_MAX)
        End Sub
    End Structure
#End Region

#Region "Dictionary Structures"
    Friend Structure LS_DICT_MAIN_STRUCT

        Dim CurrentSet As LE_CURRENT_RECORD

        'NEW - Multi-lingual dictionary (09-SEP-1999).
        Dim CurrentTransNo As LS_LANGUAGE

        Dim Code As String
        Dim Comment As String

        Dim CreatedBy As String
        Dim UpdatedBy As String

        Dim Created As Date
        Dim Updated As Date

        Dim Locked As Short

        <VBFixedArray(15)> Dim Item() As LS_DICT_ITEM_STRUCT
        ''' <summary>
        ''' Gives sixteen dictionary entries, 0 to 15; ReDim without Preserve drops any entries
        ''' already held.
        ''' </summary>
        Public Sub Initialize()
            ReDim Item(15)
        End Sub
    End Structure
#End Region

#Region "Report Period Structures"
    Friend Structure LS_REPORT_PERIOD_DATE_ITEM_STRUCT
        Dim Code As String
        Dim Updated As Date
        Dim UserID As String
        Dim UsePeriod As Boolean
        Dim CurrentPeriod As Integer
        Dim UseDate As Boolean
        Dim CurrentDate As Date
        Dim DateCategory As LS_CAL_DATE
        Dim DateOffset As Short
    End Structure

    ''' <summary>
    ''' Item is not sized in this structure, and Count, Max and Current are Shorts, so assigning
    ''' them a value above 32767 raises an overflow.
    ''' </summary>
    Friend Structure LS_REPORT_PERIOD_DATE_STRUCT
        Dim Count As Short
        Dim Max As Short
        Dim Current As Short
        Dim Item() As LS_REPORT_PERIOD_DATE_ITEM_STRUCT
    End Structure
#End Region

#Region "Security View Structures"
    Friend Structure LS_SERCURITY_VIEW_ITEM_STRUCT
        Dim Description As String
        Dim BitPosition As Short
        Dim UserProfileCount As Short
        ''' <summary>
        ''' UserProfiles and UserNames are separate unsized arrays that stay Nothing until something
        ''' ReDims them.
        ''' </summary>
        Dim UserProfiles() As String
        Dim UserNameCount As Short
        Dim UserNames() As String
    End Structure

    Friend Structure LS_SERCURITY_VIEW_STRUCT
        Dim Count As Short
        Dim Current As Short
        ''' <summary>
        ''' The used bit positions are kept in a String rather than a numeric bit set.
        ''' </summary>
        Dim UsedBitPositions As String
        Dim MaxBitPosition As Short
        Dim Item() As LS_SERCURITY_VIEW_ITEM_STRUCT
    End Structure
#End Region

#Region "General Program Structures"
    Friend Structure RENVEREX_STRING_FIND_STRUCT

        Dim Buffer As String
        Dim Eof As Short
        Dim Position As Integer

        Dim Text As String
        Dim Code As String
        Dim Data As String

    End Structure
    Friend Const LE_STRING_NEST_MAX As Short = 5
    ''' <summary>
    ''' CurString(5) declares indices 0 to 5, six records, with LE_STRING_NEST_MAX as the highest
    ''' valid index; a nesting number of 6 or more falls outside the array.
    ''' </summary>
    Friend CurString(5) As RENVEREX_STRING_FIND_STRUCT
    '^^^<<< USED WHEN FINDING NESTED FIND STRING IN BUFFER
    Friend CurStringNestNo As Short

#End Region

#Region "Internal Database Structures"
    Friend Structure LS_DICT_ITEM_STRUCT


        Dim Description As String
        Dim Block As Short
    End Structure

#End Region

#Region "Alchemy Declaration"
    ''' <summary>
    ''' A class despite the STRUCT suffix; it has no methods, so InitializeDone is a plain flag that
    ''' nothing in this class sets.
    ''' </summary>
    Friend Class LS_ALCHEMY_SERIAL_STRUCT

        'Used when User "Unlocks" the system to allow all system serial structure
        Public IsSuperUser As Boolean
        'NEW - Only valid for the application
        Public DemoMode As Boolean

        Public NoBullShit As Boolean
        Public AgentMode As Boolean

        Public ExpiryDate As Date
        Public WarningNoOfDays As Integer
        Public ExpirySoonWarningRequired As Boolean
        Public ExpirySoonDays As Integer

        Public ExpiryProductDescription As String
        Public ExpiredWarningRequired As Boolean
        Public Licensee As String
        Public LicenseeNo As String
        Public LicenseeNoIsNotUniform As Boolean
        Public BrandID As Integer

        Public SoftwareSupplier As String

        'This is an APPLICATION based variable.
        Public MaxUsers As Integer
        'Only to be used in the App context.
        'Changed from AccessLockApp to AccessDeniedApp.
        '(28/11/2003).
        Public ApplicationAccessDenied As Boolean

        Public SerialKeyInvalid As Boolean
        Public DeveloperMode As Boolean
        Public LastChangeDateTime As Date

        Public InitializeDone As Boolean

    End Class
#End Region

#Region "Branding Structures"
    Public Structure RENVEREX_BRANDING_LANGUAGE_RENAME_ITEM_STRUCT

        Dim Pattern As String
        Dim ReplaceStr As String
        Dim ReplaceWith As String
    End Structure
    Public Structure RENVEREX_BRANDING_LANGUAGE_RENAME_STRUCT
        Dim Count As Short
        Dim Item() As RENVEREX_BRANDING_LANGUAGE_RENAME_ITEM_STRUCT
    End Structure
    Public Structure RENVEREX_BRANDING_STRUCT
        Dim Enabled As Boolean
        Dim Name As String
        Dim IconRemapping As Boolean
        Dim LogoName As String
        Dim LogoFontName As String
        Dim LogoFontSize As Single
        Dim LogoFontBold As Boolean
        Dim LogoVisible As Boolean
        Dim HelpFileName As String
        Dim HelpCommandLine As String
        Dim HelpMode As String

        'New - 
        Dim Id As Integer

        ''' <summary>
        ''' NewName.Item starts as Nothing, and its Count is independent of the array's length.
        ''' </summary>
        Dim NewName As RENVEREX_BRANDING_LANGUAGE_RENAME_STRUCT

        Dim ProductViewDefault As String
    End Structure
#End Region

#Region "Enums"
    Public Enum LE_CLIENT_REG
        LEN_GROUP = 20
        LEN_KEYID = 42
    End Enum

    Friend Enum LE_CODE
        IS_CUSTOM_LOOKUP = 1000
        IS_CUSTOM_SUPPRESS_LOAD = 1010
        IS_SQL_LOOKUP = 2000
    End Enum

    Public Enum LE_CONFIG_REG
        LEN_GROUP = 12
        LEN_TYPE = 12
        LEN_CODE = 30
        LEN_DESCRIPTION = 60
    End Enum

    ''' <summary>
    ''' IS_SET is -1 because Visual Basic converts True to -1, so CInt(True) equals IS_SET and
    ''' CInt(False) equals IS_NOT_SET; a fresh CurrentSet field holds 0, which is IS_NOT_SET.
    ''' </summary>
    Public Enum LE_CURRENT_RECORD
        IS_SET = -1
        IS_NOT_SET = 0
    End Enum

    Public Enum LE_ERROR
        IS_GENERAL = 9030
        IS_MISSUSE = 9031
        IS_UNKNOWN_CMD = 9032
        IS_NO_CURRENT = 9033
        IS_OVERFLOW = 9034
        IS_OPEN_FILE = 9035
        IS_OUT_OF_RANGE = 9036
    End Enum

    Friend Enum LE_FONT_DISPLAY
        IS_REPLACE = 1
        IS_FORCE = 2
    End Enum

    ''' <summary>
    ''' Lengths named for RENVEREX_SERVER_REGISTER_STRUCT's fields are KeyID 80, Dtext1 100, and
    ''' Dtext2 to Dtext4 40 each; the structure's fields themselves are ordinary variable-length
    ''' Strings.
    ''' </summary>
    Public Enum LE_SERVER_REG
        LEN_KEYID = 80
        LEN_DTEXT1 = 100
        LEN_DTEXT2 = 40
        LEN_DTEXT3 = 40
        LEN_DTEXT4 = 40
    End Enum

    Public Enum LE_SPLASH_FORM_MODE
        IS_SPLASH = 1
        IS_DISPLAY_GRAPHIC = 2
    End Enum

    ''' <summary>
    ''' IS_LEAVE_ALONG is 0, the value every new Enum field starts with, so an update item whose
    ''' Action was never set reads as leave alone.
    ''' </summary>
    Public Enum LS_CONNECTION_UPDATE_ACTION
        IS_LEAVE_ALONG = 0
        IS_UPDATE = 1
        IS_ADD = 2
    End Enum

    ''' <summary>
    ''' IS_INFO is 0, so a fresh field of this type reads as an information entry.
    ''' </summary>
    Public Enum LS_LOG_CATEGORY
        IS_INFO = 0
        IS_WARNING = 1
        IS_ERROR = 2
        IS_AUDIT_SUCCESS = 3
        IS_AUDIT_FAIL = 4
        IS_STAT = 5
        IS_DATA = 6
        IS_DEBUG = 7
    End Enum
#End Region

End Class
