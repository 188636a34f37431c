''' <summary>
''' Holds the engine's tag strings, limits and record layouts. Every Const here is implicitly Shared
''' and reachable through the class name. The Friend fields further down are instance fields, so
''' each csAlchemyGlobal object carries its own current product, session and state structures.
''' </summary>
Public Class csAlchemyGlobal
    Inherits csAlchemyConstants

    Public Engine As csEnginePublic
    Public ControlTags As csAlchemyControlTags
    ''' <summary>
    ''' Single keeps about seven significant decimal digits, and 6.320022 already uses seven. The
    ''' stored value is therefore only the nearest Single to that number, so compare it with other
    ''' Single values rather than with a Double.
    ''' </summary>
    Public Const LE_ALCHMEY_VERSION As Single = 6.320022
    Public Const LE_ALCHEMY_TREE_MAX_DISPLAY As Integer = 300000
    Public Const LE_ALCHEMY_TREE_MAX_DISPLAY_SILENT As Integer = 100000
    ''' <summary>
    ''' Written in decimal: 65280 is &amp;HFF00 in hex. LS_ALCHEMY_FILTER_REFERENCE_COLOUR 65535 is
    ''' &amp;HFFFF, and LS_ALCHEMY_FILTER_LIKE_COLOUR 12648384 is &amp;HC0FFC0 (192 * 65536 + 255 *
    ''' 256 + 192).
    ''' </summary>
    Public Const LS_ALCHEMY_OUTPUT_SELECTED_COLOUR As Integer = 65280
    Public Const LS_ALCHEMY_OUTPUT_NOT_SELECTED_COLOUR As Integer = &HFFFFFF
    Public Const LS_ALCHEMY_OUTPUT_EXTRACT_TYPE_TAG As String = "{ExtractType}"
    Public Const LS_ALCHEMY_OUTPUT_REVERSE_SIGN As Integer = 204
    Public Const LS_ALCHEMY_FILTER_REFERENCE_COLOUR As Integer = 65535
    Public Const LS_ALCHEMY_FILTER_LIKE_COLOUR As Integer = 12648384
    ''' <summary>
    ''' "&lt;sFm1&gt;" and "&lt;sFm2&gt;" differ only in the digit, so a search for "&lt;sFm" alone
    ''' matches both inner and outer tags. Each end tag is its start tag with "/" after "&lt;", and
    ''' each pair must be renamed together.
    ''' </summary>
    Public Const LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_INNER_FORMULA_START_TAG As String = "<sFm1>"
    Public Const LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_INNER_FORMULA_END_TAG As String = "</sFm1>"
    Public Const LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_OUTTER_FORMULA_START_TAG As String = "<sFm2>"
    Public Const LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_OUTTER_FORMULA_END_TAG As String = "</sFm2>"
    Public Const LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_FIELD_TAG As String = "{_sf_}"
    Public Const LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_OUTPUT_NUMBERFORMAT_START_TAG As String = "<sNf>"
    Public Const LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_OUTPUT_NUMBERFORMAT_END_TAG As String = "</sNf>"
    Public Const LS_ALCHEMY_FIXED_LOOKUP_FILTER_ONLY_TAG As String = "!!FilterOnly!!"
    Public Const LS_ALCHEMY_INCLUDE_FILE_TAG As String = "{IncludeFile}"
    Public Const LS_ALCHEMY_CONTROL_TAG_USER_OPTION As String = "USEROPTION"
    Public Const LS_ALCHEMY_CONTROL_TAG_USER_OPTION_GROUP As String = "USEROPTIONGROUP"
    Public Const LS_ALCHEMY_DATE_DEFAULT_OVERRIDE_TAG As String = "==>"
    Public Const LS_ALCHEMY_PRODUCT_FORCE_TERMINATE As String = "Alchemy Force Termination"
    Public Const LS_ALCHEMY_QUERY_FILTER_PRODUCT_KEY As String = "Product"
    Public Const LS_ALCHEMY_QUERY_FILTER_TABLE_KEY As String = "Table"
    ''' <summary>
    ''' "ConstStr:" and "ConstNum:" are both nine characters long, so the value after either prefix
    ''' starts at the same offset, character 10.
    ''' </summary>
    Public Const LS_ALCHEMY_QUERY_FILTER_CONST_STR_KEY As String = "ConstStr:"
    Public Const LS_ALCHEMY_QUERY_FILTER_CONST_NUM_KEY As String = "ConstNum:"
    Public Const LS_ALCHEMY_QUERY_OUTPUT_PLACE_HOLDER_PREFIX As String = "PlcHld-"
    Public Const LS_ALCHEMY_FIELD_TABLE_MODIFIER_KEYWORD As String = "TableModifier"
    Public Const LS_ALCHEMY_CREATE_VIRTUAL_TABLE_KEYWORD As String = "/*ALCHEMY CREATE VIRTUAL TABLE"
    Public Const LS_ALCHEMY_CREATE_VIRTUAL_TABLE_MODIFY_VALUE_KEYWORD As String = "MODIFY VALUE"
    Public Const LS_ALCHEMY_CREATE_VIRTUAL_TABLE_CYCLE_VALUES_KEYWORD As String = "CYCLE VALUES"
    Public Const LS_ALCHEMY_CREATE_VIRTUAL_TABLE_SINGLE_LETTER_VALUES_KEYWORD As String = "SINGLE LETTER"
    Public Const LS_ALCHEMY_QUERY_MODE_DATA_LINK As String = "DatLnk"
    Public Const LS_ALCHEMY_QUERY_MODE_SUMMARY_LINK As String = "SumLnk"
    Public Const LS_ALCHEMY_QUERY_MODE_SUMMARY_REPORT As String = "SumRpt"
    Public Const LS_ALCHEMY_QUERY_MODE_DETAIL_REPORT As String = "DetRpt"
    Public Const LS_ALCHEMY_QUERY_MODE_TASK As String = "Task"
    Public Const LS_ALCHEMY_QUERY_MODE_ALLOW_INSERT As String = "AllowInsert"
    Public Const LS_ALCHEMY_QUERY_MODE_ALLOW_DELETE As String = "AllowDelete"
    Public Const LS_ALCHEMY_QUERY_MODE_ALLOW_UPDATE As String = "AllowUpdate"
    ''' <summary>
    ''' Every two-character filter prefix in this list ("*=", "*!", "*?", "*~", "&lt;&lt;", "&lt;!",
    ''' "&gt;&gt;", ".&gt;", "*&gt;") is exactly this length.
    ''' </summary>
    Public Const LS_ALCHEMY_FILTER_LENGTH_TAGS As Short = 2
    Public Const LS_ALCHEMY_FILTER_DEFAULT_PRESERVE_TAG As String = "<PRESERVE>"
    Public Const LS_ALCHEMY_FILTER_ALL_TAG As String = "<ALL>"
    Public Const LS_ALCHEMY_FILTER_IS_NULL_TAG As String = "<IS NULL>"
    Public Const LS_ALCHEMY_FILTER_IS_NULL_TAG2 As String = "<NULL>"
    Public Const LS_ALCHEMY_FILTER_IS_NOT_NULL_TAG As String = "<IS NOT NULL>"
    Public Const LS_ALCHEMY_FILTER_LIKE_TAG As String = "*="
    Public Const LS_ALCHEMY_FILTER_NOT_LIKE_TAG As String = "*!"
    Public Const LS_ALCHEMY_FILTER_SUBSTRING As String = "*?"
    Public Const LS_ALCHEMY_FILTER_NOT_BETWEEN_TAG As String = "*~"
    Public Const LS_ALCHEMY_FILTER_SUBSTRING_PLACE_HOLDER_1 As String = "[#]"
    ''' <summary>
    ''' "#" also occurs inside "[#]", so a search or replace for this placeholder hits the bracketed
    ''' one too. Handling "[#]" before "#" keeps the bracketed form intact.
    ''' </summary>
    Public Const LS_ALCHEMY_FILTER_SUBSTRING_PLACE_HOLDER_2 As String = "#"
    ''' <summary>
    ''' "&lt;&lt;" is also LS_ALCHEMY_DICTIONARY_TAG_START, and "&gt;&gt;" below is also
    ''' LS_ALCHEMY_DICTIONARY_TAG_END. Text starting with "&lt;&lt;" therefore matches both
    ''' constants, and only the context that checks it decides which meaning applies.
    ''' </summary>
    Public Const LS_ALCHEMY_FILTER_EXTENDED_TAG As String = "<<"
    Public Const LS_ALCHEMY_FILTER_EXTENDED_NOT_TAG As String = "<!"
    Public Const LS_ALCHEMY_FILTER_UPPERCASE_TAG As String = ">>"
    Public Const LS_ALCHEMY_FILTER_LOWERCASE_TAG As String = ".>"
    Public Const LS_ALCHEMY_FILTER_LITERAL_TAG As String = "*>"
    Public Const LS_ALCHEMY_DICTIONARY_TAG_START As String = "<<"
    Public Const LS_ALCHEMY_DICTIONARY_TAG_END As String = ">>"
    ''' <summary>
    ''' "..." is also the first three characters of LS_ALCHEMY_HIERARCHY_PARTIAL_LIST_CAPTION
    ''' ("...&gt;&gt;"). A StartsWith test for this caption therefore matches both captions, while
    ''' an exact comparison tells them apart.
    ''' </summary>
    Public Const LS_ALCHEMY_HIERARCHY_UNEXPLORED_CAPTION As String = "..."
    Public Const LS_ALCHEMY_HIERARCHY_UNEXPLORED_TAG As String = "<UNEXPLORED>"
    Public Const LS_ALCHEMY_HIERARCHY_PARTIAL_LIST_CAPTION As String = "...>>"
    Public Const LS_ALCHEMY_HIERARCHY_PARTIAL_LIST_TAG As String = "<PARTIAL_LIST>"
    Public Const LS_ALCHEMY_JOINLOOKUP_CODEPATH_SEP As String = ":="
    Public Const LS_ALCHEMY_TREEVIEW_TVWCHILD As Short = 4
    Public Const LS_ALCHEMY_TREEVIEW_TVWFIRST As Short = 0

#Region " CONSTANTS - INTERNAL (Thou shalt not touch!) "
    '::#################################################################################################
    '::#################################################################################################
    '::#################################################################################################
    '::#################################################################################################
    '::#################################################################################################
    '::#################################################################################################
    '** CONSTANTS
    '////////////

    '----PRODUCT ITEM STRUCTURE----
    Friend Const LE_ALCHEMY_PERIOD_CAL_MAX As Short = 23

    '----DEFAULT PRODUCT STRUCTURE----
    Friend Const LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_CACH_MAX As Short = 10

    '------------------------------------------------------


    '** VARIABLES
    '////////////
    Friend gProductCurrent As Short
    ''' <summary>
    ''' This field and gProductCurrent above are instance fields, not Shared. Another
    ''' csAlchemyGlobal object keeps its own current product and session.
    ''' </summary>
    Friend gUserSessionCurrent As Integer


    '----PRODUCT FILE STRUCTURE---------
    Friend Const LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_EMAIL_ITEM_MAX As Short = 10
    ''' <summary>
    ''' Used as an upper bound, so arrays sized with it hold 33 entries, 0 to 32.
    ''' </summary>
    Friend Const LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_MAX As Short = 32
    ''' <summary>
    ''' Used as an upper bound, so the cache holds 11 entries, 0 to 10.
    ''' </summary>
    Friend Const LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_CACHE_MAX As Short = 10

    '-----------------------------------

    '----GLOBAL MAIN CURRENT ALCHEMY STRUCTURE------
    'Stores the current Alchemy structure

    Friend curAlchemy As LE_ALCHEMY_MAIN_STRUCT

    '-----------------------------------------------

    Friend curAlchemyObject As LE_ALCHEMY_OBJECT_STRUCT

    ''' <summary>
    ''' These cur... fields are structures, so passing one ByVal hands over a copy of its scalar
    ''' fields. Changes made there are lost unless it is passed ByRef, although array elements
    ''' changed through the copy still show, because the arrays are shared.
    ''' </summary>
    Friend curAlchemyTimeTaken As LE_ALCHEMY_TIME_TAKEN_STRUCT

    Friend curAlchemyFileTag As LE_ALCHEMY_FILE_TAG_STRUCT
    '-----ALCHEMY LANGUAGE FILE------- '
    Public Const LS_ALCHEMY_FILE_LANG_MODIFIED As Short = 256
    ''' <summary>
    ''' This layout's Initialize takes the item count. Its Item and Settings arrays are Nothing
    ''' until Initialize(Count) is called.
    ''' </summary>
    Friend curAlLangFile As LS_ALCHEMY_FILE_LANG_STRUCT
    '-------------------------------------

    '----Query Buffer/Handlder-------
    'Stores the current Queeries
    Friend curAlchemyQueryBuffer As LS_ALCHEMY_QUERY_BUFFER_STRUCT
    ''' <summary>
    ''' A value-type field. The Filter, Output and FeedBack Item arrays are Nothing, and their Count
    ''' and Current are 0, until they are set.
    ''' </summary>
    Friend curAlcQueryHandlerEdit As LS_ALCHEMY_QUERY_HANDLER_EDIT_STRUCT
    '---------------------------------

    Public Const LS_FENTENO_SQL_SCHEMA_PARM As String = "(@p@)"


#End Region

    ''' <summary>
    ''' Structures cannot declare a parameterless constructor, so each layout that has arrays gets
    ''' an Initialize method instead. VBFixedArray only tells the Visual Basic file functions
    ''' (FileGet and FilePut) how many elements to read or write. It allocates nothing, so CodeArray
    ''' stays Nothing until Initialize runs.
    ''' </summary>
    <Serializable()> Friend Structure LE_ALCHEMY_PERIOD_CALCULATION_STRUCT
        Dim InitializeDone As Boolean
        <VBFixedArray(LE_ALCHEMY_PERIOD_CAL_MAX)> Dim CodeArray() As String
        Dim Position As Short
        Dim MaxPeriods As Short
        Dim FirstPeriod As Integer
        Dim CurrentPeriod As Integer
        Dim CurrentYear As Integer
        Dim CurrentPPP As Short
        Dim Offset As Integer
        Dim Offset2 As Integer
        Dim Code As String
        Dim PeriodFrom As Integer
        Dim PeriodTo As Integer
        Dim IsRelative As Boolean
        Dim AllowZeroPeriods As Boolean

#Region "Initialize"
        Sub Initialize()
            ' ReDim without Preserve, so calling Initialize again discards any codes already
            ' stored. With LE_ALCHEMY_PERIOD_CAL_MAX at 23 the array holds 24 entries, indices 0
            ' to 23.
            ReDim CodeArray(LE_ALCHEMY_PERIOD_CAL_MAX)
        End Sub
#End Region
    End Structure

    ''' <summary>
    ''' Cal and CalClear are separate structures, and Initialize sizes each CodeArray on its own. An
    ''' assignment such as Cal = CalClear afterwards would leave both fields sharing CalClear's
    ''' array.
    ''' </summary>
    <Serializable()> Friend Structure LE_ALCHEMY_PERIOD_STRUCT
        Dim Cal As LE_ALCHEMY_PERIOD_CALCULATION_STRUCT
        Dim CalClear As LE_ALCHEMY_PERIOD_CALCULATION_STRUCT
        Dim Range As LE_ALCHEMY_PERIOD_RANGE_STRUCT
        Dim CurrentPeriod As Integer
        Dim MaxPeriods As Integer
        Dim StartPeriod As Integer
        Sub Initialize()
            Cal.Initialize()
            CalClear.Initialize()
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_FILTER_ITEM_STRUCT
        Dim CodePath As String
        Dim CodePathNo As Short
        Dim TableID As Short
        Dim TableNo As Short
        Dim FieldNo As Short
        <VBFixedArray(2)> Dim Value() As String
        <VBFixedArray(2)> Dim ValueDisplay() As String
        Dim Block As LE_ALCHEMY_FILTER_BLOCK
        Dim LookupSQL As String
        Dim Level As Short
        Dim DisplayIndex As Integer
        Dim UpperCase As Boolean
        Dim Compare As LS_ALCHEMY_FILTER_COMPARE
        Dim WhereLogic As LE_ALCHEMY_FILTER_WHERE_LOGIC
        Dim WhereLogicOverRide As Boolean
        Dim BracketOpen As Integer
        Dim BracketClose As Integer
        Dim ExtendedOptions As String
        Dim NotLogic As Boolean

        Public Sub Initialize()
            ' Value and ValueDisplay each get three entries, indices 0 to 2. Keep each
            ' VBFixedArray(2) attribute and its ReDim bound equal, so the file layout and the
            ' in-memory array agree.
            ReDim Value(2)
            ReDim ValueDisplay(2)
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_LANGUAGE_ITEM_STRUCT
        Dim Code As String
        Dim Category As Short
        <VBFixedArray(15)> Dim Description() As String
        Public Sub Initialize()
            ' Sixteen descriptions, indices 0 to 15. The same bound of 15 is used for
            ' Combinations, LangDescList, LS_ALCHEMY_FILE_LANG_ITEM_STRUCT.Description and the
            ' language Settings array. An index in range for one of them is in range for all only
            ' while these bounds stay equal.
            ReDim Description(15)
        End Sub
    End Structure


    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONVERSION_CODES_ITEM_STRUCT
        Dim Code As String
        <VBFixedArray(15)> Dim Combinations() As String
        Dim AlwaysInEnglish As Boolean
        Public Sub Initialize()
            ' Sixteen combinations, indices 0 to 15, the same span as the other per-language
            ' arrays.
            ReDim Combinations(15)
        End Sub

    End Structure
    ''' <summary>
    ''' After Initialize, Item holds LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_CACH_MAX + 1 = 11
    ''' entries, indices 0 to 10. RoundRobin must stay inside that range wherever it is used to
    ''' index Item.
    ''' </summary>
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_CACH_STRUCT
        Dim RoundRobin As Short
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_CACH_ITEM_STRUCT
        Sub Initialize()
            ReDim Item(LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_CACH_MAX)
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_STRUCT
        Dim UserOptionsPresent As Boolean
        Dim Count As Integer
        Dim Max As Integer
        Dim LastFoundIndex As Integer
        Dim LastFoundSubIndex As Integer
        Dim SessionOverride As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_SESSION_OVERRIDE_STRUCT
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_ITEM_STRUCT
        Sub Initialize()

        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_HIERARCHIES_ITEM_STRUCT
        Dim ID As Integer
        Dim Description As String
        <VBFixedArray(15)> Dim LangDescList() As String
        Dim LangDescAllSame As Boolean 'Used to speed up description selction
        Dim TableIntCode As String
        Dim SuperFieldValues As String
        Dim CodePath As String
        Dim IsGroupDefault As Boolean
        Dim IsFamilyDefault As Boolean
        Dim TempTables As LE_ALCHEMY_DEF_PRODUCT_HIERARCHIES_TEMP_STRUCT
        Dim SQLFieldRef As String
        Dim SQLTableRef As String

        Sub Initialize()
            ' Sixteen entries, indices 0 to 15, the same span as the other per-language arrays.
            ReDim LangDescList(15)
        End Sub
    End Structure
#Region " Filter Defaults Structure "
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_FILTER_DEFAULTS_ITEM_STRUCT
        <VBFixedArray(2)> Dim Value() As String
        '***************
        Sub Initialize()
            ' Three values, indices 0 to 2, the same shape as a filter item's Value.
            ReDim Value(2)
        End Sub
        '***************
    End Structure
#End Region
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONNECTION_STRUCT
        Dim Initialised As Boolean
        Dim InitialisedDoneTime As Date
        Dim ShowStatus As Boolean
        Dim index As Short
        Dim Engine As Short
        Dim DatabaseCodePage As Integer
        Dim DatabaseCodePageName As String
        Dim DatabaseCodePageConvertionRequired As Boolean
        Dim Directory As String
        Dim Enabled As Boolean
        Dim Primary As Boolean
        Dim DriverName As String
        Dim OptionsSqlJoinsInWhereClause As Boolean
        Dim OptionsSqlSubStringSuppress As Boolean
        Dim OptionsSqlTopSuppress As Boolean
        Dim OptionsSqlUnionsSuppress As Boolean
        Dim OptionsSqlLikeSuppress As Boolean
        Dim OptionsSqlUCaseSuppress As Boolean
        Dim OptionsSqlIsNullSuppress As Boolean
        Dim OptionsSqlDateTimeSecSuppress As Boolean
        Dim OptionsSqlWhereConstSuppress As Boolean
        Dim OptionsSqlGroomCharColumns As Boolean
        Dim OptionsSqlFromBracketsSuppress As Boolean
        Dim OptionsSqlUseGroupByOrdinals As Boolean
        Dim OptionsSqlProtectData As Boolean
        Dim OptionsSqlOrderByOrdinalsSuppress As Boolean
        Dim PlugInIndex As Short

        Dim Database As String
        Dim DataDirectory As String
        Dim SqlInitialisation As String
        Dim SqlTerminate As String
        Dim SqlUserLookup As String
        Dim SqlUserGroups As String
        Dim SqlUserMappingValidate As String
        Dim SqlUserLogon As String
        Dim SqlUserLogoff As String
        Dim SqlControlTags As String
        Dim SqlTableCheck As String
        Dim QueryEditProcess As String
        Dim QueryEditPostProcess As String

        Dim UserID As String
        Dim UserName As String
        Dim SecurityEnabled As Boolean

        Dim AdditionalOther As String
        Dim AdditionalPassword As String

        '##===--------------------------- NOTE:75425
        'Moved these items inside this structure as they do not progate accros
        'the connections, and some settings may be differents for each connection

        Dim ReportWizard As Boolean
        Dim Modules As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_MODULES_STRUCT
        <VBFixedArray(10)> Dim Flags() As Boolean
        Dim SubConnections As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_SUB_STRUCT
        Sub Initialize()
            ' Eleven flags, indices 0 to 10. ReDim resets every flag to False. InitialisedDoneTime
            ' holds Date.MinValue until it is set.
            ReDim Flags(10)
        End Sub
    End Structure

    ''' <summary>
    ''' One product's full definition. Assigning this structure to another variable copies the
    ''' scalar fields, but the arrays inside stay shared between the two copies. That covers Table,
    ''' TransLimitAll, IconFileName, Connection.Flags and every nested Item array, as well as
    ''' ThreadLock. Changing an element through one copy therefore shows through the other, so an
    ''' independent copy needs each array copied as well.
    ''' </summary>
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_ITEM_STRUCT
        Dim Code As String
        Dim SubCode As String
        Dim SubAlias As String
        Dim SubRedirectMainConnection As Short
        Dim DisplayCode As String   'Can be a conbination of SubCode and Code
        Dim DisplayCodeNoSub As String 'is the same as code, unless there was a SubCode, in which case it is the main product code.

        Dim Version As String
        Dim CompileDateStamp As Date
        Dim AuthorProductRegistration() As String
        Dim Description As String
        Dim ToolTip As String
        Dim MaxTreeLevel As Short
        Dim Enabled As Boolean
        Dim Visible As Boolean

        Dim Connection As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_STRUCT
        Dim TableCount As Short
        Dim TableCategoriesDone As Boolean  'This is a speed thing to indicate if the tables have been scanned for categories for the tables
        Dim TableCurrent As Short
        Dim TableAccessDeniedInternalCodes As String
        Dim UserOptions As String

        Dim PartialListCount As Integer
        Dim TransLimitAll() As Integer          'Used to indicate if a table is over the trans limit 0 = no, 1 = yes, This is static though, not contanst date etc will just force one go to server ex: Virtual Tables
        Dim TableSchema As LE_ALCHEMY_DEF_PRODUCT_TABLE_SCHEMA_STRUCT

        Dim VbScriptGlobalBuffer As String 'VBSCript buffer for the globlal initializatoin
        Dim VbScriptGlobalPresent As Boolean

        Dim Table() As LE_ALCHEMY_TABLE_ITEM_STRUCT
        Dim Lookup As LE_ALCHEMY_LOOKUP_TABLE_STRUCT
        Dim TreeHierarchy As LE_ALCHEMY_TREE_HIERARCHY_STRUCT
        Dim MutateFields As LE_ALCHEMY_MUTATE_FIELDS_STRUCT
        Dim ControlTags As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_STRUCT
        Dim Hierarchies As LE_ALCHEMY_DEF_PRODUCT_HIERARCHIES_STRUCT
        Dim SuperTable As LE_ALCHEMY_DEF_PRODUCT_SUPER_TABLE_STRUCT
        Dim FilterDefaults As LE_ALCHEMY_DEF_PRODUCT_FILTER_DEFAULTS_STRUCT
        Dim Languages As LE_ALCHEMY_DEF_PRODUCT_LANGUAGE_STRUCT
        Dim Conversions As LE_ALCHEMY_DEF_PRODUCT_CONVERSION_CODES_STRUCT
        Dim ConvertOEMtoANSI As Boolean

        Dim Directory As String
        Dim DirectoryMerge As String
        Dim DemoMode As Boolean
        Dim AccessDenied As Boolean
        ''' <summary>
        ''' An object reference, so every copy of the product structure points at the same lock
        ''' object. Locking on it from either copy therefore blocks the other.
        ''' </summary>
        Dim ThreadLock As Object

        Dim ExpiresSoonDays As Integer
        Dim IconFileName() As String
        Dim Merge As LE_ALCHEMY_DEF_PRODUCT_ITEM_MERGE_STRUCT

        'N.B. If you add code here, make realy sure you update CopyProdcutStruct in csPubProduct
        'and not forget to look at the Product initailisation code
        Dim TempWorkspace As LE_ALCHEMY_DEF_PRODUCT_TEMP_WORKSPACE_STRUCT
        Dim ForceTermination As Boolean
        Dim ForceTerminationMessage As String
        Dim PeriodsAllowZeros As Boolean 'True when some or all periods are allowed to have no behaviour
        'N.B. If you add code here, make realy sure you update CopyProdcutStruct in csPubProduct
        'and not forget to look at the Product initailisation code

        Public Sub Initialize()
            Connection.Initialize()
            ControlTags.Initialize()
            ReDim IconFileName(2)
        End Sub
    End Structure

#Region "  Fact Form Structures "

#Region "  Calculations Structure    "
    '!Calculation Structure
    <Serializable()> Friend Structure LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_EMAIL_ITEM_STRUCT
        Dim Activate As Boolean
        Dim AddressTo As String
        Dim AddressCC As String
        Dim AddressBCC As String
        Dim Subject As String
        Dim Message As String
        <VBFixedArray(LS_ALCHEMY_EMAIL.IS_FILE_ATTACH_MAX)> Dim FileAttach() As String
        Dim FileZip As Boolean
        Dim ActiveWorkSheetAttach As Boolean
        Public Sub Initialize()
            ' LS_ALCHEMY_EMAIL.IS_FILE_ATTACH_MAX is 10, so FileAttach holds 11 paths, indices 0
            ' to 10. An enum member is a compile-time constant, which is why it can also appear in
            ' the VBFixedArray attribute above.
            ReDim FileAttach(LS_ALCHEMY_EMAIL.IS_FILE_ATTACH_MAX)
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_ITEM_STRUCT
        Dim Active As Short
        Dim AlertCode As String
        Dim AlertComments As String
        Dim Formula As String
        Dim Comments As String
        Dim Email As LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_EMAIL_ITEM_STRUCT
        Dim Font As LE_ALCHEMY_FONT_ATTR_STRUCT
        Dim SuppressModesActive As Boolean
        Dim SuppressModes As String 'A comma (,) seperated text list of output extract mode to suppress on (empty for all).
        ''' <summary>
        ''' Email.Initialize sizes FileAttach. Font holds no arrays and needs no setup.
        ''' </summary>
        Sub Initialize()
            Email.Initialize()
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_STRUCT
        Dim Count As Short
        Dim CodePath As String
        Dim Buffer As String
        <VBFixedArray(LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_MAX)> _
        Dim Item() As LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_ITEM_STRUCT
        Sub Initialize()
            ' LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_MAX is an upper bound, not a count, so this gives
            ' 33 items, indices 0 to 32.
            ReDim Item(LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_MAX)
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_CACHE_STRUCT
        ''' <summary>
        ''' When used as an index into Item, this must stay within 0 to
        ''' LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_CACHE_MAX, that is 0 to 10.
        ''' </summary>
        Dim RoundRobinCount As Short
        <VBFixedArray(LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_CACHE_MAX)> _
        Dim Item() As LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_STRUCT
        Sub Initialize()
            ' Eleven cache slots, indices 0 to 10. Each slot is a whole format table whose own
            ' Item array is still Nothing after this call.
            ReDim Item(LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_CACHE_MAX)
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_CAL_FIELD_STRUCT
        Dim Cancelled As Boolean
        Dim Description As String
        Dim DefaultValue As String
        Dim Formula As String
        Dim Format_Renamed As LS_ALCHEMY_FIELD_VARTYPE 'Example Char, Num, DateTime
        Dim CodePath As String  '---- Internal only Re-Calculated Everytime ----
        Dim FormatTable As LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_STRUCT
        Dim FormatTableCache As LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_CACHE_STRUCT
        Dim ErrorMessage As String
        Dim AllowFiltering As Boolean
        ''' <summary>
        ''' FormatTable gets Item 0 to 32 (33 entries) and FormatTableCache gets Item 0 to 10 (11
        ''' entries). Only these outer arrays are sized; the entries' own Initialize is not called.
        ''' Each entry's Email.FileAttach, and each cache entry's Item array, therefore stays
        ''' Nothing until it is initialised on its own.
        ''' </summary>
        Sub Initialize()
            FormatTable.Initialize()
            FormatTableCache.Initialize()
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_FORMAT_TABLE_ITEM_STRUCT
        ''' <summary>
        ''' Each name in a Dim list gets the As type, so RowFrom and RowTo are both Integer.
        ''' </summary>
        Dim RowFrom, RowTo As Integer
        Dim ColFrom, ColTo As Integer
        Dim Section As Short '0=Filter,1=Table,2=Output
        Dim FilteredColID As Short 'Populated with column ID when the table section is formated related to an output column when in filter mode.
        Dim Font As LE_ALCHEMY_FONT_ATTR_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_FORMAT_TABLE_STRUCT
        Dim Count, Max As Integer
        Dim StartRow, StartCol, EndCol, Current As Integer
        Dim Item() As LE_ALCHEMY_FORMAT_TABLE_ITEM_STRUCT
        Dim OutputFont As LE_ALCHEMY_FONT_ATTR_STRUCT
        Dim OutputEmail As LE_ALCHEMY_CAL_FIELD_FORMAT_TABLE_EMAIL_ITEM_STRUCT
        Sub Initialize()
            ' Sizes OutputEmail.FileAttach only. Item has no declared bound and stays Nothing
            ' until it is ReDim'ed.
            OutputEmail.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' A second set of display, output, filter, format table, cell reference and modify structures,
    ''' next to the live ones in LE_ALCHEMY_MAIN_STRUCT. Assigning one set to the other copies
    ''' scalar fields but shares every array between them.
    ''' </summary>
    <Serializable()> Friend Structure LE_ALCHEMY_CLEAR_STRUCT
        Dim Display As LE_ALCHEMY_DISPLAY_STRUCT
        Dim Output As LE_ALCHEMY_OUTPUT_STRUCT
        Dim Filter As LE_ALCHEMY_FILTER_STRUCT
        Dim FormatTables As LE_ALCHEMY_FORMAT_TABLE_STRUCT
        Dim CellRef As LE_ALCHEMY_CELLREF_CACH_STRUCT
        Dim Modify As LE_ALCHEMY_MODIFY_PRODUCT_DEF_STRUCT
        ''' <summary>
        ''' Sizes only FormatTables.OutputEmail.FileAttach. The Item arrays of Display, Output,
        ''' Filter, FormatTables and CellRef stay Nothing.
        ''' </summary>
        Sub Initialize()
            FormatTables.Initialize()
        End Sub
    End Structure
#End Region
    <Serializable()> Friend Structure LE_ALCHEMY_XML_TREE_STRUCT
        Dim TableNo As Short
        Dim Depth As Integer
        ''' <summary>
        ''' PathStack has 11 entries, 0 to 10. A path deeper than that needs the array resized
        ''' first; otherwise the index throws IndexOutOfRangeException.
        ''' </summary>
        <VBFixedArray(10)> Dim PathStack() As String
        Dim Count As Integer
        Dim PathList As String
        Sub Initialize()
            ReDim PathStack(10)
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_XML_STRUCT
        Dim SourceURL As String 'The web Address where the xml input is comming from
        Dim Tree As LE_ALCHEMY_XML_TREE_STRUCT
        Dim FeedSet As LE_ALCHEMY_XML_RECORDSET_STRUCT
        Dim Stream As LE_ALCHEMY_XML_STREAM_STRUCT
        Sub Initialize()
            ' Only Tree has its array sized here. FeedSet.Item and Stream.Item stay Nothing.
            Tree.Initialize()
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_FLAGS_STRUCT
        Dim ReplaceExistingTags As Boolean
        Dim VbScriptMode As Boolean
        Dim VbScriptIsGlobal As Boolean
        Dim VbScriptIsGlobalDim As Boolean
        Dim VbScriptTimeout As Integer
        Dim ExecuteCommand As Boolean
        Dim SQLErrorsSuppress As Boolean
        Dim SQLErrorNumber As Integer
        Dim SQLErrorMesssage As String
        Dim VBScriptResult As Object
        Dim MergeSection As Boolean
        Dim MergeSectionDir As String '##===--------------------------- NOTE:75425
        Dim StatusTimerStart As Integer
        Dim StatusTimer As Integer
        Dim ControlBlock As Boolean
        Dim ControlBlockCode As String
        Dim DefineTablesAdd As Boolean
        Dim DefineTableTreeAdd As Boolean
        Dim DefineFieldsAdd As Boolean
        Dim SessionStateGetScript As Boolean
        Dim SessionStateRefreshScript As Boolean
        Public Sub Initialize()
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_PRODUCT_ITEM_STRUCT
        Dim Code As String
        Dim Description As String
        Dim ControlTagCach As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_CACH_STRUCT
        Dim VbScriptGlobalDim As csVbScriptHost
        Dim Flags As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_FLAGS_STRUCT
        ''' <summary>
        ''' ControlTagCach.Item gets 11 entries, 0 to 10. Flags holds no arrays, so it needs no
        ''' sizing.
        ''' </summary>
        Sub Initialize()
            ControlTagCach.Initialize()
            Flags.Initialize()
        End Sub
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_MAIN_STRUCT
        Dim Modify As LE_ALCHEMY_MODIFY_PRODUCT_DEF_STRUCT
        Dim Template As LS_ALCHEMY_TEMPLATE_STRUCT
        Dim TemplateList As LS_ALCHEMY_TEMPLATE_LIST_STRUCT

        Dim Filter As LE_ALCHEMY_FILTER_STRUCT
        Dim Output As LE_ALCHEMY_OUTPUT_STRUCT
        Dim Display As LE_ALCHEMY_DISPLAY_STRUCT
        Dim ConvertOEMtoANSI As Boolean
        Dim CalculatedField As LE_ALCHEMY_CAL_FIELD_STRUCT
        Dim VbScript As csVbScriptHost
        Dim TableExists As LE_ALCHEMY_TALBE_EXISTS_STRUCT
        Dim FormatTable As LE_ALCHEMY_FORMAT_TABLE_STRUCT
        Dim ColumnSortNo As Short
        Dim DisplayFieldGroupFilterModeOn As Boolean
        Dim DisplayFieldGroupFilter As String
        Dim SumOutputValuesMode As Boolean
        Dim GroupByMode As Boolean
        Dim QueryMode As LS_ALCHEMY_QUERY_MODE
        Dim ExecutiveMode As LS_ALCHEMY_EXECUTIVE_MODE
        Dim CubeMode As Boolean
        Dim SimpleFilterCriteriaOnly As Boolean
        Dim QueryModeAdhocDrilldown As Boolean
        Dim SqlTop As LE_ALCHEMY_SQL_TOP_STRUCT
        Dim ForceSingleRanges As Boolean
        Dim DebugMode As Boolean
        Dim DebugCodePaths As Boolean
        Dim XMLSendMode As Boolean
        Dim DecimalSeparater As String
        Dim TransLimit As Integer
        Dim TransLimitOverride As Boolean
        Dim UserLogonedOn As Boolean
        Dim UserLogonedControl As String
        Dim MaxTreeLevel As Short ' The active max level for tree searching
        Dim MaxTreeLevelDefault As Short
        Dim CellRef As LE_ALCHEMY_CELLREF_CACH_STRUCT
        Dim OutputInBlocks As LE_ALCHEMY_OUTPUT_IN_BLOCKS_STRUCT
        Dim ReportRows, ReportCols As Integer
        Dim SessionID As String 'Contains this session alchemy Object collection key registration.
        Dim SessionIDDead As String 'Contains the session before it was swaped out by new session.
        Dim UserDefOutputFilter As Boolean 'Used to indicate that a filter item is also a user defined output field
        Dim UserOptionsDefaultsOnlyMode As Boolean 'Used to indecate to recursevly readthrough a control tag and empty the defulats only.
        Dim LookupControlTags As LE_ALCHEMY_LOOKUP_CONTROL_TAGS_STRUCT
        Dim ControlTagsSuppressWarnings As Boolean
        Dim ControlTagsSuperKeysNotDefinedMode As Boolean 'Used to scan thrugh control tags to determine what super keys are not defined.
        Dim SuppressBy As LE_ALCHEMY_SUPPRESS_BY_STRUCT
        Dim Periods As LE_ALCHEMY_PERIOD_STRUCT
        Dim SQLSection As LS_ATOM_SQL_SECTION
        Dim SQLProcessingPresentCount As Integer
        Dim SQLProcessingContinueFrom As Integer
        Dim SQLProcessing() As String
        Dim PlugIn As LS_ALCHEMY_PLUG_IN_STRUCT
        Dim OverrideSystem As LE_ALCHEMY_OVERRIDE_SYSTEM_STRUCT
        'Test Mode
        Dim TestMode As Boolean
        Dim TestModeLookupMode As Boolean
        Dim TestModeLookupList() As String
        Dim TestModeErrorMessage As String
        'FeedBack - This is to return back some information on the backend process execution for filter and fieldtype auto mode
        Dim FeedBackDemoMode As Boolean
        Dim FeedBackSqlErrorDesc As String
        Dim FeedBackSqlErrorSqlcmd As String 'Runtime replacement of parameterised parms.
        Dim FeedBackSqlDebug As String
        Dim FeedBackQueryTimeSec As Double   'Execution time in seconds
        Dim Clear As LE_ALCHEMY_CLEAR_STRUCT
        Dim ReportDesingerFilteredColMode As Boolean 'Format Table Toggle: when on formating will only work on filtered columns. When off will work on all columns.
        Dim TemplateSaveMode As Boolean

        Dim RSS As LE_ALCHEMY_RSS_STRUCT
        Dim XML As LE_ALCHEMY_XML_STRUCT
        Dim Database As LE_ALCHEMY_DB_STRUCT
        Dim QuerySqlBuffer As LS_ALCHEMY_QUERY_SQL_STRUCT
        Dim SuppressSQLExecution As Boolean

        Dim ConnectionFailure As Boolean
        Dim StartDone As Boolean 'Indicates that the pre startup was done (Connection,Version,SysProducts,Users etc)
        Dim QueryPagingActive As Boolean 'Used to switch on or off the paging buffering on the server when in query server mode. When icon is activated from the SQL Query Grid only.

        Dim Product As LE_ALCHEMY_PRODUCT_STRUCT

        ''' <summary>
        ''' Calls Initialize on the five members whose types define one. Filter.Item, Output.Item,
        ''' SQLProcessing, TestModeLookupList and the other open arrays stay Nothing and need a
        ''' ReDim before the first index. Calling this again resets those five members' arrays to
        ''' fresh empty slots.
        ''' </summary>
        Sub Initialize()
            CalculatedField.Initialize()
            FormatTable.Initialize()
            Periods.Initialize()
            Clear.Initialize()
            XML.Initialize()
        End Sub
    End Structure


#End Region
    '----LANGUAGE STRUCTURE----
    <Serializable()> Friend Structure LS_ALCHEMY_FILE_LANG_ITEM_STRUCT
        Dim Code As String
        Dim Comment As String
        Dim Category As Short
        <VBFixedArray(15)>
        Dim Description() As String
        Dim Reserved1 As Object
        Sub Initialize()
            ReDim Description(15)
        End Sub
    End Structure
    <Serializable()> Friend Structure LS_ALCHEMY_FILE_LANG_STRUCT
        Dim Count As Integer
        Dim Item() As LS_ALCHEMY_FILE_LANG_ITEM_STRUCT
        <VBFixedArray(15)>
        Dim Settings() As LS_ALCHEMY_FILE_LANG_SETTING_ITEM_STRUCT
        Dim Reserved1 As Date
        Dim Reserved2 As String
        Dim Reserved3, Reserved4, Reserved5 As Object

        ''' <summary>
        ''' The parameter Count hides the structure's own Count field, so this method never writes
        ''' the field, which keeps its previous value. ReDim Item(Count) makes Count + 1 entries and
        ''' the loop initialises each one, including index Count. For example, Count = 0 gives one
        ''' item and Count = 4 gives five.
        ''' </summary>
        Sub Initialize(ByVal Count As Integer)
            Dim idx As Integer
            ' Sixteen settings, indices 0 to 15. The array is replaced, so any earlier settings
            ' are lost.
            ReDim Settings(15)
            ReDim Item(Count)
            ' Each item's Description array is sized here, so the whole item array is ready to use
            ' straight after this call. The other Initialize methods in this file size only their
            ' outer array.
            For idx = 0 To Count
                Item(idx).Initialize()
            Next
        End Sub
    End Structure
    '------------------------------------------------
    '************************************************
#Region "  Product     "
    '!Product
    '******************************************
    '----PRODUCT FILE STRUCTURE---------
    <Serializable()> Friend Structure LS_ALCHEMY_PRODUCT_FILE_RESERVE_ITEM_STRUCT
        Dim Code As String
        Dim Description As String
        Dim Buffer As String
        Dim Reverse1 As Boolean
        Dim Reverse2 As Boolean
        Dim Reverse3 As Date
        <VBFixedArray(9)> Dim Reserve4() As Object
        Sub Initialize()
            ' Reserve4 gets ten entries, indices 0 to 9.
            ReDim Reserve4(9)
        End Sub
    End Structure

    '"This Allows for 10 extentions items
    <Serializable()> Friend Structure LS_ALCHEMY_PRODUCT_FILE_STRUCT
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
        Dim Reserve3 As Date 'Actual Date built
        Dim Reserve4 As Integer 'Actual time build
        Dim Resever5 As LS_ALCHEMY_PRODUCT_FILE_RESERVE_STRUCT
        <VBFixedArray(19)> Dim Reserve6() As Object
        Sub Initialize()
            ' Reserve6 gets twenty entries, indices 0 to 19.
            ReDim Reserve6(19)
        End Sub
    End Structure
#End Region
#Region "   Query Handler     "
    '!Query Handler
    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_HANDLER_EDIT_FILTER_ITEM_STRUCT
        Dim CodePath As String
        Dim CodePathNo As Short
        <VBFixedArray(2)> Dim Value() As String
        <VBFixedArray(2)> Dim ValueResolved() As String '<==This is the resolved data from a worksheet based value (If it is not a work sheet based value it's left blank).

        Public Sub Initialize()
            ' Both arrays get three entries, 0 to 2, so index i in Value lines up with index i in
            ' ValueResolved.
            ReDim Value(2)
            ReDim ValueResolved(2)
        End Sub

    End Structure

    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_HANDLER_EDIT_FEED_BACK_ITEM_STRUCT
        Dim Cagetory As LS_ALCHEMY_QUERY_FEED_BACK
        Dim CodePath As String
        Dim CodePathNo As Short
        <VBFixedArray(2)> Dim flag() As Integer
        <VBFixedArray(2)> Dim Value() As String
        Public Sub Initialize()
            ' flag and Value each get three entries, 0 to 2.
            ReDim flag(2)
            ReDim Value(2)
        End Sub
    End Structure
    '------------------------------------------------
#End Region


    '***********************************************
    '************************************************
    '----DEFAULT PRODUCT STRUCTURE----
    '===================================================
    Friend Enum LE_ALCHEMY_ALLOW_FOR_NULLS
        ''' <summary>
        ''' IS_WHEN_ANY_TABLE_LEVEL (3) equals IS_WHEN_ROOT_TABLE (1) Or IS_WHEN_CHILD_TABLE (2). A
        ''' bit test with And 1 or And 2 is therefore true for it as well as for the matching single
        ''' member. IS_NONE (0) passes neither test and is also the value of an unset field.
        ''' </summary>
        IS_NONE = 0
        IS_WHEN_ROOT_TABLE = 1
        IS_WHEN_CHILD_TABLE = 2
        IS_WHEN_ANY_TABLE_LEVEL = 3
    End Enum
    <Serializable()> Friend Structure LE_ALCHEMY_CELLREF_CACH_ITEM_STRUCT
        Dim CellRef As String
        Dim Value As Object
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_CELLREF_CACH_STRUCT
        Dim Count, Max As Integer
        Dim Item() As LE_ALCHEMY_CELLREF_CACH_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DB_STRUCT
        Dim Active As Boolean
        Dim Filename As String
        Dim ConID As Short
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONNECTION_MODULES_ITEM_STRUCT
        Dim ID As Integer
        Dim Description As String
        Dim ControlTag As String
        Dim AccessDenied As Boolean
        Dim Expired As Boolean
        Dim ExpiresSoon As Boolean
        Dim ExpiresSoonDays As Integer

        '##===--------------------------- NOTE:75425
        'When extensions are loaded the actual product code is repleted by the extensions
        Dim ExtensionFentenoCode As String
        Dim ExtensionIsDemoMode As Boolean
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONNECTION_MODULES_STRUCT
        Dim Count As Short
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_MODULES_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONNECTION_SUB_STRUCT
        Dim Count As Short
        Dim Current As Short
        Dim AutoRelease As Boolean
        Dim IndexPointer() As Short
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_ITEM_STRUCT
        Dim Code As String
        Dim Count As Integer
        Dim Max As Integer
        Dim ColumnItem() As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_ITEM_VALUE_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_ITEM_VALUE_STRUCT
        Dim Code As String
        Dim Value As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_MAIN_CACH_ITEM_STRUCT
        Dim Index As Integer
        Dim SubIndex As Integer
    End Structure

    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_SESSION_OVERRIDE_ITEM_STRUCT
        Dim Code As String
        Dim Value As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_SESSION_OVERRIDE_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_SESSION_OVERRIDE_ITEM_STRUCT
        ' The Buffers and time stamp below are used to check if the Session script buffer has changed
        Dim ScriptBuffer As String
        Dim OverrideBuffer As String
        Dim RefreshBuffer As String
        Dim RefreshLastDone As Date 'Holds the date time that the time limit was reached just in case a 20h30
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_CONVERSION_CODES_STRUCT
        Dim LanguageIndex As Short 'This is always the current language it should always be.
        Dim Count As Short
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_CONVERSION_CODES_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_FILTER_DEFAULTS_STRUCT
        Dim Count, Max As Short
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_FILTER_DEFAULTS_ITEM_STRUCT
    End Structure

    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_HIERARCHIES_STRUCT
        Dim Count As Short
        Dim TempTableLogicSuppress As Boolean 'Used to prevent temp tables being used in some filter operation. Ex: Like etc
        Dim TempTableInitializeDone As Boolean 'Used to see if the external temp drives has been initialized
        Dim TempTableWorkSpace As String       'Holds the current temp work space in teh extrenal database
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_HIERARCHIES_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_HIERARCHIES_TEMP_ITEM_STRUCT
        Dim SQLSourceTableName As String
        Dim SQLSourceFieldName As String
        Dim SQLTempTableName As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_HIERARCHIES_TEMP_STRUCT
        Dim Count As Integer
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_HIERARCHIES_TEMP_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_ITEM_MERGE_EXTENSION_ITEM_STRUCT
        Dim ProductCode As String
        Dim Description As String
        Dim Directory As String
        Dim DependsOn As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_ITEM_MERGE_EXTENSION_STRUCT
        Dim Count As Integer
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_ITEM_MERGE_EXTENSION_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_ITEM_MERGE_STRUCT
        Dim Present As Boolean
        Dim SqlInitialisation As String
        Dim SqlTerminate As String
        Dim SqlControlTags As String
        Dim SqlUserLogon As String
        Dim SqlUserLogoff As String
        Dim Extensions As LE_ALCHEMY_DEF_PRODUCT_ITEM_MERGE_EXTENSION_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_LANGUAGE_STRUCT
        Dim Count As Integer
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_LANGUAGE_ITEM_STRUCT
    End Structure
    '!Product Definition
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_STRUCT
        Dim FileTag As LE_ALCHEMY_FILE_TAG_STRUCT
        Dim ProductInitialized As Boolean
        Dim ProductCount As Short
        Dim MergeMode As Boolean    'Indicates that the alchemy product has been mereged
        Dim Product() As LE_ALCHEMY_DEF_PRODUCT_ITEM_STRUCT
    End Structure
    '************************************************
    '------------------------------------------------
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_SUPER_TABLE_CACHE_ITEM_STRUCT
        Dim Value As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_SUPER_TABLE_CACHE_STRUCT
        Dim Count, Max As Integer
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_SUPER_TABLE_CACHE_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_SUPER_TABLE_STRUCT
        Dim Present As Boolean
        Dim GlobalPossible As Boolean 'Used to determin if the super data is possible at the global level see Table Modifiers
        Dim TableModifiersPresent As Boolean 'Marked on the TradTable structure to quick scan.
        Dim TableNo As Short
        Dim Display As LE_ALCHEMY_DISPLAY_STRUCT
        Dim CacheList() As LE_ALCHEMY_DEF_PRODUCT_SUPER_TABLE_CACHE_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_TABLE_SCHEMA_ITEM_STRUCT
        Dim Owner As String
        Dim TableName As String
        Dim Database As String
        Dim ConnectionID As Integer
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_TABLE_SCHEMA_STRUCT
        Dim Count As Integer
        Dim Item() As LE_ALCHEMY_DEF_PRODUCT_TABLE_SCHEMA_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DEF_PRODUCT_TEMP_WORKSPACE_STRUCT
        Dim TableName As String
        Dim TableRequiresDrop As Boolean
    End Structure


    '---------------------------------------------------------------
    '===================================================
#Region "   Display     "
    '!Display
    '----FIELD STRUCTURE-----
    <Serializable()> Friend Structure LE_ALCHEMY_DISPLAY_ITEM_STRUCT
        Dim CodePath As String
        Dim CodePathParent As String 'Used to produce multiple supper entry lines in dictionary
        Dim Description As String
        Dim TableNo As Short
        Dim FieldNo As Short
        Dim Level As Short
        Dim TableID As Short
        Dim Header As Boolean
        Dim Bold As Boolean
        Dim Colour As Integer
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DISPLAY_STRUCT
        Dim DisplayCount As Integer
        Dim DisplayMax As Integer
        Dim TimeTaken As Double 'In seconds.
        Dim TableIDMax As Short
        Dim ProductCode As String
        Dim TableCode As String
        Dim TableNo As Short
        Dim QueryMode As Short
        Dim LastSuperFieldFilerCRC As String
        Dim TreeViewObjectMode As Boolean
        Dim Item() As LE_ALCHEMY_DISPLAY_ITEM_STRUCT
        Dim TableTree As LE_ALCHEMY_DISPLAY_TABLE_TREE_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DISPLAY_TABLE_TREE_ITEM_STRUCT
        Dim CodePath As String
        Dim TableInternalCode As String
        Dim DisplayIndexStart As Integer
        Dim TableNo As Short
        Dim TableID As Short
        Dim Level As Short
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_DISPLAY_TABLE_TREE_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As LE_ALCHEMY_DISPLAY_TABLE_TREE_ITEM_STRUCT
    End Structure

    '------------------------------------------------
    '===================================================
#End Region
#Region "   Field     "
    '!Field
    <Serializable()> Friend Structure LE_ALCHEMY_FIELD_ITEM_STRUCT
        Dim Code As String
        Dim Description As String
        Dim MaxLength As Short
        Dim DecimalPlaces As Short
        Dim DataType As Short
        Dim FilterRange As Short
        Dim FilterDefault As Short
        Dim Manditory As Short
        Dim Lookup As String
        Dim LookupIndex As Short
        Dim SQLref As String
        Dim SQLType As Short
        Dim IsUnicode As Boolean
        Dim SqlJoin As String 'Used to specify an explicate field on a join in a complex join.
        Dim ConvAndCheck As String 'This allows conversion starting tags to be placed on it, if any code part starts with it, it will call the program to convert it.
        Dim ConvAndCheckLink As Short 'Used to indicate that this tag needs to have a link to a lookup table.
        Dim GroupFilter As String   'A type of lock level: Field: Users Name data field is only seen when you are in group/filtering: Departments that have the Approval Code a certain value.
        Dim ExtendedAttributes As String 'End user extended attributes, such as visible everywhere in program (not just in design mode.
        Dim IsUniqueCode As Boolean
        Dim IsCombinationField As Boolean
        Dim CategoryCode As String '"A character code that can be used to specify the unique data code category for a field.
        Dim RelatedField As String 'Used as part of allowing a field to have generic names or flexible namess as selected by the user.
    End Structure
    '------------------------------------------------
    '===================================================
#End Region
#Region "  Filter      "
    '!Filter
    '----FILTER STRUCTURE-----
    <Serializable()> Friend Structure LE_ALCHEMY_FILE_TAG_STRUCT
        ''' <summary>
        ''' Same type as LE_ALCHMEY_VERSION. Converting either one to Double before comparing can
        ''' make equal versions differ in the trailing digits.
        ''' </summary>
        Dim Version As Single 'File version
        Dim BuildStamp As Date
        Dim DateTimeLang As Date 'The date the languae file was built
        Dim CurrentTag As String
        Dim Language As Short
        Dim OtherDate As Date
        Dim ProductList As String
        Dim Reserved1 As String
    End Structure
    ''' <summary>
    ''' IS_NORMAL is 0, so any Block not yet set reads as IS_NORMAL.
    ''' </summary>
    Friend Enum LE_ALCHEMY_FILTER_BLOCK
        IS_NORMAL = 0
        IS_START = 1
        IS_MIDDLE = 2
        IS_END = 3
    End Enum
    <Serializable()> Friend Structure LE_ALCHEMY_FILTER_STRUCT
        Dim FilterCount As Short
        Dim CustomWhereLogic As Boolean
        Dim DistinctMode As Boolean
        Dim UserDefinedFieldsPresent As Boolean
        Dim GobalSuperFieldsPresent As Boolean
        Dim PageSize As Integer
        Dim PageManualClose As Boolean
        Dim Item() As LE_ALCHEMY_FILTER_ITEM_STRUCT
        Dim Processing As LE_ALCHEMY_PROCESSING_STRUCT
    End Structure
    ''' <summary>
    ''' IS_DEFAULT is 0, the value every new field of this type holds. An untouched filter item
    ''' therefore reads as IS_DEFAULT rather than as AND or OR.
    ''' </summary>
    Friend Enum LE_ALCHEMY_FILTER_WHERE_LOGIC
        IS_DEFAULT = 0
        IS_OR = 1
        IS_AND = 2
    End Enum
#End Region
    ''' <summary>
    ''' Public, unlike most layouts here, so it can appear in members visible outside this assembly.
    ''' It is embedded by value in the alert, format table and output item layouts.
    ''' </summary>
    <Serializable()> Public Structure LE_ALCHEMY_FONT_ATTR_STRUCT
        Dim Active As Boolean
        Dim ForeKickin As Boolean
        Dim ForeColor As Integer
        Dim BackKickin As Boolean
        Dim BackColor As Integer
        Dim FontKickin As Boolean
        Dim fontName As String
        Dim FontSize As Single
        Dim FontItalic As Boolean
        Dim FontBold As Boolean
        Dim FontStrikethru As Boolean
        Dim FontUnderLine As Boolean
        Dim EntireRow As Boolean
        Dim HideShow As Short
        Dim Comments As String
    End Structure
#Region "   General     "
    '!General
    <Serializable()> Friend Structure LE_ALCHEMY_FORCE_JOINS_ITEM_STRUCT
        Dim Code As String
        Dim TableID As Short
        Dim DAGField As String
    End Structure
#End Region

#Region " General List Structures "
    <Serializable()> Friend Structure LE_ALCHEMY_GENERAL_LIST_ITEM_STRUCT
        Dim Text1 As String
        Dim Text2 As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_GENERAL_LIST_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As LE_ALCHEMY_GENERAL_LIST_ITEM_STRUCT
    End Structure
#End Region
#Region "  Hierarch     "
    Public Enum LE_ALCHEMY_ITEM_COLOUR
        IS_SUM = &HAA
        IS_SPECIAL = &HFF0000
        IS_HIERARCHY = &H8000
    End Enum

    '------------------------------------------------
#End Region
#Region "   Lookup Tables    "
    '!Lookup Tables
    '----LOOKUP TABLE STRUCTURE----
    '--------------------------------------------------
    <Serializable()> Friend Structure LE_ALCHEMY_LOOKUP_CONTROL_TAGS_STRUCT
        Dim CodePath As String
        Dim ParmCount As Short
        Dim Values() As String 'The Values Parms are totaly dependand on the control tag itself, but a Longitude and Latitude in geo code is one example.
    End Structure

    <Serializable()> Friend Structure LE_ALCHEMY_LOOKUP_ITEM_STRUCT
        Dim Code As String
        Dim Description As String
        Dim ShortDescription As String
        Dim SQLcmd As String
        Dim Combinations As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_LOOKUP_TABLE_ITEM_STRUCT '--- One per lookup table
        ''' <summary>
        ''' Code and Description are both String, because the As clause applies to every name in the
        ''' list.
        ''' </summary>
        Dim Code, Description As String
        Dim Category As Short
        Dim SQLcmd As String
        Dim Count As Short
        Dim Item() As LE_ALCHEMY_LOOKUP_ITEM_STRUCT '--- Array for each lookup product
        Dim ConvAndCheck As String 'This allows conversion starting tags to be placed on it, if any code part starts with it, it will call the program to convert it.
        Dim ConvAndCheckLink As Short 'Used to indicate that this tag needs to have a link to a lookup table.
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_LOOKUP_TABLE_STRUCT
        Dim Count As Short
        Dim Table() As LE_ALCHEMY_LOOKUP_TABLE_ITEM_STRUCT
    End Structure
#End Region
    '///////////////////////////////////////////////////////////////////////////
    <Serializable()> Friend Structure LE_ALCHEMY_MODIFY_PRODUCT_DEF_STRUCT
        Dim TableBufferAdd As String
        Dim TableIntCodeHistory As String
        Dim TableFieldIntCodeHistory As String
        Dim TableInternalCodeLast As String
        Dim TableHierarchyInsertAtCode As String
        Dim TableHierarchyInsertAtIndex As Short
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_MUTATE_FIELDS_ITEMS_STRUCT
        Dim Buffer As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_MUTATE_FIELDS_STRUCT
        Dim Count As Short
        Dim Max As Short
        Dim Item() As LE_ALCHEMY_MUTATE_FIELDS_ITEMS_STRUCT
    End Structure
#Region "ADO and Field Buffers"
    ''' <summary>
    ''' dr, dt and dtdr refer to live ADO.NET objects, and a copy of this structure shares them. The
    ''' data reader stays open until it is closed.
    ''' </summary>
    <Serializable()> Friend Structure LE_ALCHEMY_OBJECT_STRUCT
        Dim dr As IDataReader 'is set at runtime, so we can loop all fine
        Dim dt As DataTable
        Dim dtdr() As DataRow
        Dim dtIndex As Integer
        Dim dtActive As Boolean 'Indicate that the table has been passed in for editing
        Dim dtdrActive As Boolean 'Indicates that the data table has been streamed down and started to be used.
        Dim dtEoF As Boolean 'Indicates that the view has been scanned to the EoF ready for post process.
        Dim RowValue() As Object 'Used to hold the current row values when in query post process.
    End Structure
    '------------------------------------------------
#End Region
#Region "   Output     "
    '!Output
    '----OUTPUT STRUCTURE-----
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_IN_BLOCKS_STRUCT
        Dim OutputHeader As Boolean
        Dim OutputCaptions As Boolean
        Dim Start As Short
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_ITEM_FIELD_CAL_ITEM_STRUCT
        Dim CodePath As String
        Dim ItemIndex As Short
        Dim IsFilter As Boolean
        Dim FilterValue As String
        Dim InputParmIndex As Short
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_ITEM_FIELD_CAL_STRUCT
        Dim Count As Short
        Dim MapToFilterIndex As Short
        Dim Item() As LE_ALCHEMY_OUTPUT_ITEM_FIELD_CAL_ITEM_STRUCT
        Dim VbScript As csVbScriptHost
        Dim VbScriptCompiled As Boolean
        Dim VbScriptCompileFailed As Boolean
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_ITEM_FORMAT_TABLE_STRUCT
        Dim Required As Boolean
        Dim Font As LE_ALCHEMY_FONT_ATTR_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_ITEM_STRUCT
        Dim CodePath As String 'The actual codepath without the Seq number portion.
        Dim CodePathNo As Short 'Is the input index to the filter for the current length of table item
        Dim TableID As Short
        Dim TableNo As Short
        Dim FieldNo As Short
        Dim LookupTable As Short
        Dim Level As Short
        Dim DisplayIndex As Integer
        Dim Value As Object
        Dim ValueDescription As String 'Holds the Lookup Desc calculated in the DP at runtime for return to the client in query handler.
        Dim ExtractMode As LS_ALCHEMY_EXTRACT_MODE
        Dim ExtractModeOrginal As LS_ALCHEMY_EXTRACT_MODE 'Holds the original Extraction Mode when a SQL Lookup is changed to miltiselection.
        Dim ExtractReverseSign As Boolean 'used to flip the sign Reverse.
        Dim Hidden As Boolean
        Dim FieldCal As LE_ALCHEMY_OUTPUT_ITEM_FIELD_CAL_STRUCT
        Dim SortOrder As Short
        Dim SortDirection As LS_ALCHEMY_SORT
        Dim FormatTable As LE_ALCHEMY_OUTPUT_ITEM_FORMAT_TABLE_STRUCT
        Dim OnColumns As Boolean 'When in Cube mode indicates that it is used as a column heading.
        Dim ExtendedAttribute As String 'This is a attribute that is extneded to the data field through the data dictionary, dosn't actually care what or why it is just a simple additional information.
        Dim ExtendedOptions As String 'This allows a user to preform an expression that is performed during or after the query process
        Dim AsDescription As String 'QueryHandler Only -- An override to the system default name to show in the grid databse header.
        Dim UseRawValue As Boolean 'Indicates to use the raw value and don't apply any Convert and Check
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_MAP_CAPTION_EXTENDED_ITEM_STRUCT
        Dim Caption As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_MAP_CAPTION_EXTENDED_STRUCT
        Dim Item() As LE_ALCHEMY_OUTPUT_MAP_CAPTION_EXTENDED_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_MAP_ITEM_STRUCT
        Dim ValueIndex As Short
        Dim Caption As String
        Dim CaptionExtended As LE_ALCHEMY_OUTPUT_MAP_CAPTION_EXTENDED_STRUCT
        Dim Header As String
        Dim IsJoinLookup As Boolean 'Setup at layout time to indecate this is a codepath to a tag output descr
        Dim IsAlias As Boolean 'Indecates that this column is a constant or funcIon Alias(As) Name only 
        Dim JoinLookupCodePath As String 'The field to join the lookup data to.
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_MAP_STRUCT  '??This has now become a thin link table it hold one value array setup internely
        Dim Count As Short
        Dim CaptionExtendedCount As Short
        Dim Item() As LE_ALCHEMY_OUTPUT_MAP_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_SCRIPT_POSTPROCESS_STRUCT
        Dim Present As Boolean
        Dim VbScriptBuffer As String
        Dim TimeOut As Integer
        Dim ItemPreserve() As LE_ALCHEMY_OUTPUT_ITEM_STRUCT
        Dim ItemSwap() As LE_ALCHEMY_OUTPUT_ITEM_STRUCT 'This is the formated updated and ready fo a new row process, if there is no post processing, this structure dont exist.
        Dim Result As LS_ALCHEMY_OUTPUT_POST_PROCESS
        Dim EofOverride As Boolean
        Dim Eof As Boolean
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_SCRIPT_PREPROCESS_STRUCT
        Dim Present As Boolean
        Dim VbScriptBuffer As String
        Dim TimeOut As Integer
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OUTPUT_STRUCT
        Dim OutputCount As Short
        Dim Current As Short
        Dim Max As Short
        'The high level Item array where each item may refer to one people the key field or Descriptors categories
        Dim Item() As LE_ALCHEMY_OUTPUT_ITEM_STRUCT
        'The real data structure of what columns each spans and if it is a Summary or dediut heading, etc.
        Dim Map As LE_ALCHEMY_OUTPUT_MAP_STRUCT
        Dim CalFieldsPresent As Boolean
        Dim CalFieldsAlertsOrFormatsPresent As Boolean
        Dim CalFieldsAlertsPresent As Boolean
        Dim CalFieldsFormatTablesPresent As Boolean
        Dim HighestSortOrderSpecified As Short
        Dim FilterColIDIndex As Short 'Isused to spedify the current output index of the filter field number is this is a report designer filter
        Dim FilterColIDValue As Short 'Used to specificy the actual filter field number.
        Dim SortOrderSpecified As Boolean

        'Very Basic script engine to affect field and row data before and after the output process
        Dim PreProcess As LE_ALCHEMY_OUTPUT_SCRIPT_PREPROCESS_STRUCT
        Dim PostProcess As LE_ALCHEMY_OUTPUT_SCRIPT_POSTPROCESS_STRUCT

        Dim SQLcmd As String 'Used in the query handler only, Displays the current SQL command used in the at the time.
    End Structure
#End Region
    <Serializable()> Friend Structure LE_ALCHEMY_OVERRIDE_SYSTEM_REPORT_ITEM_STRUCT
        Dim Code As String 'The control codes used iin the report logon process
        Dim UseDate As Boolean
        Dim DateValue As Date 'The date logon value
        Dim UsePeriod As Boolean
        Dim PeriodValue As Integer
    End Structure
    <Serializable()> _
Friend Structure LE_ALCHEMY_OVERRIDE_SYSTEM_REPORT_STRUCT
        Dim Count As Short
        Dim Item() As LE_ALCHEMY_OVERRIDE_SYSTEM_REPORT_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_OVERRIDE_SYSTEM_STRUCT
        Dim Reports As LE_ALCHEMY_OVERRIDE_SYSTEM_REPORT_STRUCT
    End Structure
#Region "Periods"
    <Serializable()> Friend Structure LE_ALCHEMY_PERIOD_RANGE_STRUCT
        Dim MaxPeriods As Short
        Dim AllowZeroPeriods As Boolean
        Dim Eof As Boolean 'Has only current period been completed
        Dim YearFrom As Short
        Dim PeriodFrom As Short
        Dim YearTo As Short
        Dim PeriodTo As Short
        Dim CurPeriod As Integer	' Current Period
        Dim CurYear As Integer	' Current year
        Dim CurPPP As Integer	' Current Period and Year
    End Structure
#End Region
#Region "   Pre and Post Processing Sql    "
    '!Pre Post Processing
    '----PRE and POST SQL PROCESSING STRCUTURE
    <Serializable()> Friend Structure LE_ALCHEMY_PROCESSING_ITEM_STRUCT
        Dim Active As Boolean
        Dim SQLcmd As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_PROCESSING_STRUCT
        Dim PreProcess As LE_ALCHEMY_PROCESSING_ITEM_STRUCT
        Dim PostProcess As LE_ALCHEMY_PROCESSING_ITEM_STRUCT
    End Structure
#End Region
    <Serializable()> Friend Structure LE_ALCHEMY_PRODUCT_STRUCT
        Dim Count As Short
        Dim Item() As LE_ALCHEMY_PRODUCT_ITEM_STRUCT
    End Structure

#Region " RSS Feeding Structure "
    <Serializable()> Friend Structure LE_ALCHEMY_RSS_FEED_ITEM_STRUCT
        Dim Title As String
        Dim Link As String
        Dim Description As String
        Dim Author As String
        Dim Category As String
        Dim Comments As String
        Dim Enclosure As String
        Dim Guid As String
        Dim PubDate As Date
        Dim Source As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_RSS_FEED_STRUCT
        Dim Description As String
        Dim DescriptionSuppress As Boolean
        Dim Docs As String
        Dim DocsSuppress As Boolean
        Dim Cloud As String
        Dim CloudSuppress As Boolean
        Dim Title As String
        Dim TitleSuppress As Boolean
        Dim Link As String
        Dim LinkSuppress As Boolean

        Dim TTL As Integer
        Dim PubDate As Date
        Dim LastBuildDate As Date
        Dim Category As String
        Dim CategorySuppress As Boolean
        Dim ManagingEditor As String
        Dim ManagingEditorSuppress As Boolean
        Dim Count As Integer
        Dim Item() As LE_ALCHEMY_RSS_FEED_ITEM_STRUCT
    End Structure
    <Serializable()> _
Friend Structure LE_ALCHEMY_RSS_STRUCT
        Dim Active As Boolean
        Dim SourceURL As String 'The web Address where the RSS is comming from
        Dim Feed As LE_ALCHEMY_RSS_FEED_STRUCT
    End Structure

#End Region

#Region " Field Enumerators "

    Public Enum LE_ALCHEMY_SQLTYPE
        IS_CHAR = 0
        ''' <summary>
        ''' The members after IS_CHAR take consecutive values without explicit numbers, IS_NUM 1
        ''' through IS_UNIQUE_IDENTIFIER 10. Inserting a member anywhere in this run renumbers
        ''' everything after it, which changes the meaning of any value already stored as a number.
        ''' </summary>
        IS_NUM
        IS_DATETIME
        IS_TEXT
        IS_MEMO
        IS_PERIOD_CHAR
        IS_PERIOD_CHAR2
        IS_PERIOD_NUM
        IS_TIME
        IS_SUN_FUNNY_DATE
        IS_UNIQUE_IDENTIFIER

        'Marked table and Fields will have their counterparts on SystemData3
        'On the internal data like in prodfs. this is usefull to detect in prodfl data.
        IS_MUTATING = 15
        IS_RESERVED = 16

        IS_LOOKUP_CODE = 20
        ''' <summary>
        ''' Implicitly 21 and 22, following IS_LOOKUP_CODE at 20.
        ''' </summary>
        IS_LOOKUP_DESCRIPTION
        IS_LOOKUP_SHORT_DESCR

        ''' <summary>
        ''' IS_RIGHT_PAD_ZEROS follows implicitly as 31. The character-number block runs from 50
        ''' (IS_CHAR_NUM_START) to 89 (IS_CHAR_NUM_END) in four groups of ten: pad-zero 50 to 59,
        ''' pad-space 60 to 69, pad-zero-signed 70 to 79 and pad-space-signed 80 to 89. A single
        ''' start-to-end test against IS_CHAR_NUM_START and IS_CHAR_NUM_END covers all four groups.
        ''' </summary>
        IS_RIGHT_PAD_SPACES = 30 'No numericalGroup starts at 50 to 79
        IS_RIGHT_PAD_ZEROS
        IS_CHAR_NUM_START = 50
        IS_CHAR_NUM_PAD_ZERO_START = IS_CHAR_NUM_START
        IS_CHAR_NUM_PAD_ZERO_END = IS_CHAR_NUM_START + 9
        IS_CHAR_NUM_PAD_SPACE_START = 60
        IS_CHAR_NUM_PAD_SPACE_END = IS_CHAR_NUM_START + 19
        IS_CHAR_NUM_PAD_ZERO_SIGNED_START = 70
        IS_CHAR_NUM_PAD_ZERO_SIGNED_END = IS_CHAR_NUM_START + 29
        IS_CHAR_NUM_PAD_SPACE_SIGNED_START = 80
        IS_CHAR_NUM_PAD_SPACE_SIGNED_END = IS_CHAR_NUM_START + 39
        IS_CHAR_NUM_END = IS_CHAR_NUM_START + 39

        IS_JOIN = 99
        IS_JOIN_LOOKUP = 100
        IS_JOIN_XML = 101
        'is a virtual field that allows the dictionary to filter on a pseudo field tree.
        IS_HIERARCHY = 110

        IS_START = 200
        IS_END = 301

        IS_USER_DEFINED_OUTPUT = 400

    End Enum

#End Region
#Region " SQL related Top Structures "
    <Serializable()> Friend Structure LE_ALCHEMY_SQL_TOP_STRUCT
        Dim IsPercent As Boolean
        Dim LimitNumber As Integer
        Dim CurrentRowCount As Integer
        'Indicates True if the row count is being emulated by using a counter in th row process streaming.
        'This emulation is the default and prefered method (due to paging). An option can be added with some modifications of the code
        'So the SQL Servers TOP syntax is used instead of the emulation (Client only).
        Dim IsTopRowsEmulation As Boolean
    End Structure
#End Region
#Region " SuppressBy structures "
    Public Enum LS_ALCHEMY_SUPPRESS_BY
        ''' <summary>
        ''' Starts at 1, so an unset Mode (0) matches no member.
        ''' </summary>
        IS_CREDITS = 1
        IS_DEBITS = 2
        IS_CREDITS_BY_FIELDS = 3
        IS_DEBITS_BY_FIELDS = 4
    End Enum

    <Serializable()> Friend Structure LE_ALCHEMY_SUPPRESS_BY_ITEM_STRUCT
        Dim ApplyLogic As Boolean
        Dim Value As Object
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_SUPPRESS_BY_STRUCT
        Dim Active As Boolean
        Dim Mode As LS_ALCHEMY_SUPPRESS_BY
        Dim OutPutItem() As LE_ALCHEMY_SUPPRESS_BY_ITEM_STRUCT '* used for holding values temporary. ex: FieldID, KeyValue, FieldValue
    End Structure
#End Region
#Region " Table Structure "
    <Serializable()> Friend Structure LE_ALCHEMY_TABLE_ID_WORK_ITEM_STRUCT
        Dim CodePath As String
        Dim CodePathParent As String
        Dim TableID As Short
        Dim TableNo As Short
        Dim TableName As String
        Dim SqlJoin As String
        Dim Level As Short
        Dim DisplayIndex As Integer
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_TABLE_ID_WORK_STRUCT
        Dim Count As Short
        Dim Item() As LE_ALCHEMY_TABLE_ID_WORK_ITEM_STRUCT
    End Structure
    <Serializable()> _
    Friend Structure LE_ALCHEMY_TABLE_ITEM_STRUCT '--- One per table/File in product
        Dim InternalCode As String
        'Set by alchemy version 5.0 and not currently given any other meaning.
        Dim AccessDenied As Boolean
        Dim UserCode As String 'If alchemy is used in conjugtion with an external product and the database is designed different
        'this *may* be used to indecate a completely differen table to that used in the data dictionary.
        Dim LevelOverride As Short
        Dim Description As String

        Dim ExtendedDesc As String 'External description, the Normal description is used as a user definable table item. The external is as defined by the owners
        Dim SqlTableName As String
        Dim SqlBase, SqlAdditional, SqlJoin, SqlOrderBy As String

        Dim SqlControlTags As String
        Dim SqlControlTagsRequiresExecute As Boolean
        Dim SqlControlTagsSuperFieldsDone As String 'A coma for additional superfield keys that are done for the management of unique keys columns
        Dim FilterGroup As String 'Used to identify if the Table is part of a Default Filter Entry. Filter Group is the main table item if there are any sub tables.

        Dim AllowForNulls As Short 'Used to display the table if it has any null fields for the root table or its children table structures.
        Dim ItemCount As Short
        Dim Item() As LE_ALCHEMY_FIELD_ITEM_STRUCT 'Should be mid layer key structure of
        'When extensions are loaded the actual product code is repleted by the extensions
        Dim ExtensionFentenoCode As String
        Dim ExtensionIsDemoMode As Boolean

        Dim DimensionCategory As String
        Dim FactCategory As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_TALBE_EXISTS_ITEM_STRUCT
        Dim TableName As String
        Dim Exists As Boolean
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_TALBE_EXISTS_STRUCT
        Dim Count As Short
        Dim Max As Short
        Dim TablesMissing As Boolean
        Dim Item() As LE_ALCHEMY_TALBE_EXISTS_ITEM_STRUCT
    End Structure
#End Region
#Region " Temp Storage for calc Fields and SQL Field Fields "
    <Serializable()> Friend Structure LE_ALCHEMY_TEST_VBSCRIPT_ITEM_STRUCT
        Dim FullCodePath As String
        Dim CodePath As String
        Dim Value As Object
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_TEST_VBSCRIPT_STRUCT
        Dim Count, Max As Short
        Dim Item() As LE_ALCHEMY_TEST_VBSCRIPT_ITEM_STRUCT
    End Structure
#End Region
#Region "Time Taken"
    <Serializable()> Friend Structure LE_ALCHEMY_TIME_TAKEN_STRUCT
        Dim Sql As Double
        Dim SqlCount As Double
        Dim Tree As Double
        Dim TreeCount As Integer
        Dim TreeReUseCount As Integer
    End Structure
#End Region


#Region " Tree Hierarchy Structures "
    <Serializable()> Friend Structure LE_ALCHEMY_TREE_HIERARCHY_ITEM_STRUCT
        Dim Description As String
        Dim Level, Control As Short
        Dim TableInternalCode As String
        Dim FilterGroup As String 'This item is the groups name, the top level table is used as a group default level filter.
        Dim ParentCodePath As String
        Dim CodePath As String
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_TREE_HIERARCHY_STRUCT
        Dim Count As Short
        Dim InsertPosition As Integer
        Dim Item() As LE_ALCHEMY_TREE_HIERARCHY_ITEM_STRUCT
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_TREE_HIERARCHY_WINDOW_ITEM_STRUCT
        Dim TableInternalCode As String
        Dim TableUserCode As String
        Dim TableDescription As String
        Dim FactCategory As String
        Dim DimensionCategory As String
        Dim Done As Boolean
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_TREE_HIERARCHY_WINDOW_STRUCT
        Dim Count As Short
        Dim Max As Short
        Dim Item() As LE_ALCHEMY_TREE_HIERARCHY_WINDOW_ITEM_STRUCT
    End Structure

    '--------------------------------------------------
#End Region

#Region " XML Structures   "
#Region " XML Receiver "
    <Serializable()> _
Friend Structure LE_ALCHEMY_XML_RECORDSET_ITEM_STRUCT
        Dim CodePath As String
        Dim Active As Boolean
        Dim OutputIndex As Short
        Dim FilterIndex As Short
        Dim FieldIndex As Short
        Dim Depth As Short
        Dim DataType As LS_ALCHEMY_FIELD_VARTYPE
    End Structure
    <Serializable()> _
    Friend Structure LE_ALCHEMY_XML_RECORDSET_STRUCT
        Dim Count As Integer
        Dim Item() As LE_ALCHEMY_XML_RECORDSET_ITEM_STRUCT
    End Structure
    <Serializable()> _
    Friend Structure LE_ALCHEMY_XML_STREAM_ITEM_STRUCT
        Dim Value() As Object
    End Structure
    <Serializable()> Friend Structure LE_ALCHEMY_XML_STREAM_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Depth As Integer
        Dim StampDateTime As Date
        Dim StampHashKey As String
        Dim Item() As LE_ALCHEMY_XML_STREAM_ITEM_STRUCT
    End Structure

#End Region
#End Region

#Region "  Calculation Language Const  "
    Public Enum LS_ALCHEMY_CAL_FIELD_LANGUAGE
        IS_VBSCRIPT = 0
        IS_VB
        IS_C_SHARP
    End Enum
#End Region

#Region " Alchemy Definition File Structure "
    <Serializable()> Friend Structure LS_ALCHEMY_DEF_FILE_STRUCT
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
#End Region

#Region " Email "
    Public Enum LS_ALCHEMY_EMAIL
        ''' <summary>
        ''' Serves as the upper bound of FileAttach, in both its VBFixedArray attribute and its
        ''' ReDim. Changing it changes the attachment slots to this value plus one.
        ''' </summary>
        IS_FILE_ATTACH_MAX = 10
    End Enum

#End Region

#Region "ALCHEMY LANGUAGE FILE STRUCTURES"
    <Serializable()> Friend Structure LS_ALCHEMY_FILE_LANG_SETTING_ITEM_STRUCT
        Dim Name, FontNormal, FontFixed As String 'FontFixed should allways be used in editing boxes.
        Dim Updated As Date 'Indicates that the language has been updated by the user.
        Dim Reserved1 As Object
        Dim Reserved2 As Object
    End Structure
    '------------------------------------------------

#End Region
#Region "GENERAL LIST STRUCTURE"
    '----GENERAL LIST STRUCTURE-----
    <Serializable()> Friend Structure LS_ALCHEMY_GENERAL_LIST_ITEM_STRUCT
        Dim Code As String
        Dim Other1 As String
        Dim Other2 As String
        Dim Other3 As String
    End Structure
    <Serializable()> Friend Structure LS_ALCHEMY_GENERAL_LIST_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As LS_ALCHEMY_GENERAL_LIST_ITEM_STRUCT
    End Structure
    '------------------------------------------------

#End Region
    '************************************************************************
#Region "Plugin Modules"

    ''' <summary>
    ''' PlugObject is late-bound. Copies of this item share the same plug-in object rather than
    ''' creating a new one.
    ''' </summary>
    Friend Structure LS_ALCHEMY_PLUG_IN_ITEM_STRUCT
        Dim PlugObject As Object
        Dim SqlLikeSupported As Boolean
        Dim SuppressExtractModes As String
        Dim Version As Single
    End Structure
    Friend Structure LS_ALCHEMY_PLUG_IN_STRUCT
        Dim Count As Short
        Dim Item() As LS_ALCHEMY_PLUG_IN_ITEM_STRUCT
    End Structure
#End Region

#Region "  File Structures    "
#Region "Product"
    <Serializable()> Friend Structure LS_ALCHEMY_PRODUCT_FILE_HEADER_STRUCT
        Dim HeaderTag As String
        Dim Version As String
        Dim Resvered As Object
    End Structure
    <Serializable()> Friend Structure LS_ALCHEMY_PRODUCT_FILE_RESERVE_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As LS_ALCHEMY_PRODUCT_FILE_RESERVE_ITEM_STRUCT
    End Structure
#End Region
#End Region

#Region "   Query Handler    "

    Friend Enum LS_ALCHEMY_QUERY_SQL_BUFFER_COLUMN_FIELDS
        ''' <summary>
        ''' IS_NONE is 0, the value of an OptionFieldLanguageSet that has not been assigned.
        ''' </summary>
        IS_NONE = 0
        IS_SPECIFIED_LANGUAGE = 1
        IS_CODEPATHS = 2
        IS_CODEPATHS_AND_HEADERS = 3
        IS_CODEPATH_MIXED = 4
        IS_CODEPATH_GROOMED = 5
    End Enum

#End Region

#Region " Starter - Login 'Override Systems' "


    ''' <summary>
    ''' This enum mixes three value sets: a category (10000), node types (1000, 2000, 3000) and
    ''' folder levels (0, 1, 2). The sets do not overlap, but an unset NodeType is 0, which reads as
    ''' IS_FOLDER_LEVEL_PRODUCT.
    ''' </summary>
    Public Enum LS_ALCHEMY_TEMPLATE
        IS_CATEGORY = 10000

        IS_TYPE_PRODUCT = 1000
        IS_TYPE_FOLDER = 2000
        IS_TYPE_TEMPLATE = 3000

        IS_FOLDER_LEVEL_PRODUCT = 0
        IS_FOLDER_LEVEL_MAIN = 1
        IS_FOLDER_LEVEL_ITEMS = 2
    End Enum
    Public Enum LS_ALCHEMY_TEMPLATE_EDIT
        ''' <summary>
        ''' No member is 0. Folder actions are numbered in the 100s and template actions in the
        ''' 200s.
        ''' </summary>
        IS_FOLDER_ADD = 101
        IS_FOLDER_EDIT = 102

        IS_TEMPLATE_ADD = 201
        IS_TEMPLATE_EDIT = 202
        IS_TEMPLATE_SAVE_OVER = 203

    End Enum
    Friend Structure LS_ALCHEMY_TEMPLATE_LIST_STRUCT
        Dim Count As Integer
        Dim Item() As LS_ALCHEMY_TEMPLATE_STRUCT
    End Structure
    Friend Structure LS_ALCHEMY_TEMPLATE_STRUCT
        Dim NodeID As Integer
        Dim ParentID As Integer
        Dim NodeType As LS_ALCHEMY_TEMPLATE
        Dim Code As String
        Dim Title As String
        Dim Comment As String
        Dim BlobID As Integer
        Dim ModifiedBy As String
        Dim Modified As Date
        Dim Locked As Boolean
        Dim ParentFolderName As String
        Dim QueryMode As LS_ALCHEMY_QUERY_MODE
        Dim QueryBuffer As String
    End Structure
#End Region
#Region " TREE HIRARCHY STRUCTURES "
    Public Enum LS_ALCHEMY_TREE_HIERARCHY
        ''' <summary>
        ''' Starts at 1, so a zero value is none of start, end or item.
        ''' </summary>
        IS_START = 1
        IS_END = 2
        IS_ITEM = 3
    End Enum

    '----------------------------------------------------------------------

#End Region
#Region "   QUERY BUFFER STRUCTURE   "
    '  Used for saving and loading filer parameters
    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_BUFFER_ITEM_STRUCT
        Dim Tag As String 'Indicates what key the buffer can be seen in, in the Dictionary window, helps users to identify them selfs and not see strangers Queries
        Dim Row As Integer 'Used to indicate Column reference if use
        Dim Col As Integer 'Indicates order that the queries have been saved in, so to draw from the buffer window.
        Dim Buffer As String 'The actual buffer that is stored
    End Structure
    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_BUFFER_STRUCT
        Dim Current As Integer 'The type of buffer to hold. When in Calculated Field mode the Buffers are stored for each Table (various user defined Buffer per table)
        Dim Count As Integer    'Holds the current number of buffer entires within the array
        Dim Max As Integer     'The max value of the current buffer array
        Dim Item() As LS_ALCHEMY_QUERY_BUFFER_ITEM_STRUCT 'The buffer container

    End Structure

    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_HANDLER_EDIT_FILTER_STRUCT
        Dim Item() As LS_ALCHEMY_QUERY_HANDLER_EDIT_FILTER_ITEM_STRUCT
        Dim Count As Short
        Dim Current As Short
    End Structure

    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_HANDLER_EDIT_OUTPUT_ITEM_STRUCT
        Dim CodePath As String
        Dim ExtractType As LS_ALCHEMY_EXTRACT_MODE
        Dim ReverseSigned As Boolean
        Dim SortOrder As Short
    End Structure
    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_HANDLER_EDIT_OUTPUT_STRUCT
        Dim Item() As LS_ALCHEMY_QUERY_HANDLER_EDIT_OUTPUT_ITEM_STRUCT
        Dim Count As Short
        Dim Current As Short
    End Structure
    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_HANDLER_EDIT_FEED_BACK_STRUCT
        Dim Item() As LS_ALCHEMY_QUERY_HANDLER_EDIT_FEED_BACK_ITEM_STRUCT
        Dim Count As Short
        Dim Current As Short
    End Structure
    <Serializable()> Friend Structure LS_ALCHEMY_QUERY_HANDLER_EDIT_STRUCT
        Dim Filter As LS_ALCHEMY_QUERY_HANDLER_EDIT_FILTER_STRUCT
        Dim Output As LS_ALCHEMY_QUERY_HANDLER_EDIT_OUTPUT_STRUCT
        Dim FeedBack As LS_ALCHEMY_QUERY_HANDLER_EDIT_FEED_BACK_STRUCT
    End Structure
#End Region
#Region "   Sql Query Builder      "
    Friend Structure LS_ALCHEMY_QUERY_SQL_BUFFER_ITEM_STRUCT
        Dim Category As LS_ALCHEMY_QUERY_SQL_CAT
        Dim Buffer As String
        Dim Index As Short
        Dim UpperCasePresent As Boolean
        Dim SubstringPresent As Boolean
        Dim SubstringOffset As Short
        Dim SubstringLength As Short
        Dim AsDescription As String
        Dim FormatIs As String
        Dim FormulaSeq1 As String
        Dim FormulaSeq2 As String
        Dim SchemaInfo As String
    End Structure
    Friend Structure LS_ALCHEMY_QUERY_SQL_BUFFER_STRUCT
        Dim Count As Integer
        Dim Max As Integer
        Dim Item() As LS_ALCHEMY_QUERY_SQL_BUFFER_ITEM_STRUCT
        Dim GroupByPresent As Boolean
        Dim OptionLanguage As Short
        Dim OptionLanguageSet As Boolean
        Dim OptionFieldLanguage As Short
        Dim OptionFieldLanguageSet As LS_ALCHEMY_QUERY_SQL_BUFFER_COLUMN_FIELDS
    End Structure
    Friend Enum LS_ALCHEMY_QUERY_SQL_CAT
        ''' <summary>
        ''' Explicit numbers with gaps. The SQL keyword members sit from 100 to 170 in steps of ten,
        ''' with related words numbered just after their keyword: WHERE 140, AND 141, OR 142, and
        ''' ORDER BY 150, ASC 151, DESC 152.
        ''' </summary>
        IS_NONE = 0
        IS_FIELD = 1
        IS_FIELD_VAR = 2
        IS_COMMENT = 4
        IS_REVERSE_SIGN = 7
        IS_COMMA = 8
        IS_SELECT_STAR = 9
        IS_CONSTANT_QUOTES = 20
        IS_CONSTANT_NUMBER = 21
        IS_FORMULA_SEQ = 25
        IS_FORMAT_OUTPUT = 30
        IS_EXTERNAL_REFERENCE_NAME = 35
        IS_SQL_AS = 100
        IS_SQL_SELECT = 110
        IS_SQL_DELETE = 111
        IS_SQL_UPDATE = 112
        IS_SQL_INSERT = 113
        IS_SQL_INTO = 114
        IS_SQL_VALUES = 115
        IS_SQL_USE = 116
        IS_SQL_TOP = 120
        IS_SQL_FROM = 130
        IS_SQL_WHERE = 140
        IS_SQL_AND = 141
        IS_SQL_OR = 142
        IS_SQL_ORDER_BY = 150
        IS_SQL_ORDER_ASC = 151
        IS_SQL_ORDER_DESC = 152
        IS_SQL_GROUP_BY = 160
        IS_SQL_UNION = 170
        ''' <summary>
        ''' IS_COMP_START (300) and IS_COMP_END (399) bracket the comparison categories 301 to 314.
        ''' IS_FUNC_START (500) and IS_FUNC_END (599) bracket the functions 501 to 594. A new
        ''' comparison or function must lie inside its pair of markers for a start-to-end range test
        ''' to include it.
        ''' </summary>
        IS_COMP_START = 300
        IS_COMP_EQUAL = 301
        IS_COMP_GREATER = 302
        IS_COMP_GREATER_EQUAL = 303
        IS_COMP_LESS = 304
        IS_COMP_LESS_EQUAL = 305
        IS_COMP_NOT_EQUAL = 306
        IS_COMP_LIKE = 307
        IS_COMP_LIKE_NOT = 308
        IS_COMP_BETWEEN = 309
        IS_COMP_BETWEEN_NOT = 310
        IS_COMP_IN = 311
        IS_COMP_IN_NOT = 312
        IS_COMP_NULL = 313
        IS_COMP_NULL_NOT = 314
        IS_COMP_END = 399
        IS_FUNC_START = 500
        IS_FUNC_SUM = 501
        IS_FUNC_COUNT = 502
        IS_FUNC_AVERAGE = 503
        IS_FUNC_MIN = 504
        IS_FUNC_MAX = 505
        IS_FUNC_SUBSTRING = 506
        IS_FUNC_UCASE = 507
        IS_FUNC_DISTINCT = 508
        IS_FUNC_LOOKUP_CODE = 520
        IS_FUNC_LOOKUP_DESC = 521
        IS_FUNC_LOOKUP_SHORT_DESC = 522
        IS_FUNC_HIERARCHY = 550
        IS_FUNC_IN = 590
        IS_FUNC_OUT = 591
        IS_FUNC_PARM_SEP = 593
        IS_FUNC_PARM_VALUE = 594
        IS_FUNC_END = 599
        IS_EXECUTE = 900
    End Enum
    ''' <summary>
    ''' fw, enc, iDbCon and idbCommand are object references. Copying this structure, or the
    ''' LS_ALCHEMY_QUERY_SQL_STRUCT that holds it, copies the references. Both copies then drive the
    ''' same writer and connection, and disposing through one leaves the other pointing at a closed
    ''' object.
    ''' </summary>
    Friend Structure LS_ALCHEMY_QUERY_SQL_DECLARE_BULK_TRANSFER_STRUCT
        Dim Active As Boolean
        Dim Mode As LS_ALCHEMY_QUERY_SQL_OUTPUT_MODE
        Dim OutputFilename As String
        Dim Delimiter As String
        Dim fileno As Integer
        Dim fw As System.IO.StreamWriter
        Dim enc As System.Text.Encoding
        Dim TableConnection As String
        Dim TableName As String
        Dim TablePrepareSQL As String
        Dim TablePostSQL As String
        Dim TableInsertSQL As String
        Dim TableInsertSQLList() As String
        Dim TableInsertSQLListCount As Short
        Dim iDbCon As IDbConnection
        Dim idbCommand As IDbCommand
    End Structure
    Friend Enum LS_ALCHEMY_QUERY_SQL_DECLARE_CAT
        IS_NONE = 0
        IS_UDO = 1
    End Enum
    Friend Structure LS_ALCHEMY_QUERY_SQL_DECLARE_ITEM_STRUCT
        Dim Category As LS_ALCHEMY_QUERY_SQL_DECLARE_CAT
        Dim Code As String
        Dim Description As String
        Dim DataType As LS_ALCHEMY_FIELD_VARTYPE
        Dim Buffer As String
    End Structure
    Friend Structure LS_ALCHEMY_QUERY_SQL_DECLARE_STRUCT
        Dim Count As Short
        Dim Item() As LS_ALCHEMY_QUERY_SQL_DECLARE_ITEM_STRUCT
    End Structure
    Friend Structure LS_ALCHEMY_QUERY_SQL_FILTERS_ITEM_STRUCT
        Dim CodePath As String
        Dim CodePathNo As Short
        <VBFixedArray(2)> Dim Value() As String
        Dim WhereLogic As LE_ALCHEMY_FILTER_WHERE_LOGIC
        Dim BracketOpen As Integer
        Dim BracketClose As Integer
        Dim Processed As Boolean
        Dim IsSuper As Boolean
        Dim FormulaSeq1 As String
        Dim FormulaSeq2 As String
        Dim NotLogic As Boolean
    End Structure
    Friend Structure LS_ALCHEMY_QUERY_SQL_FILTERS_STRUCT
        Dim ProductCode As String
        Dim TableCode As String
        Dim Top As String
        Dim DistinctMode As Boolean
        Dim PageSize As Integer
        Dim PageManualClose As Boolean
        Dim CursorType As LS_ALCHEMY_QUERY_SQL_CURSOR_TYPE
        Dim Count As Short
        Dim Item() As LS_ALCHEMY_QUERY_SQL_FILTERS_ITEM_STRUCT
        Dim SuperFieldValue As String
        ''' <summary>
        ''' A nested Public enum. Code outside refers to it as
        ''' LS_ALCHEMY_QUERY_SQL_FILTERS_STRUCT.LS_ALCHEMY_QUERY_SQL_CURSOR_TYPE, and it is
        ''' reachable only where the Friend structure is. IS_DEFAULT, 0, is what a new CursorType
        ''' holds.
        ''' </summary>
        Public Enum LS_ALCHEMY_QUERY_SQL_CURSOR_TYPE
            IS_DEFAULT = 0
            IS_CLIENT = 1
            IS_SERVER = 2
        End Enum
    End Structure
    Friend Structure LS_ALCHEMY_QUERY_SQL_OUTPUTS_ITEM_STRUCT
        Dim CodePath As String
        Dim CodePathNo As Short
        Dim ExtractType As LS_ALCHEMY_EXTRACT_MODE
        Dim ReverseSign As Boolean
        Dim SortOrder As Short
        Dim UpperCasePresent As Boolean
        Dim AsDescription As String
        Dim IsConstant As Boolean
        Dim FormatIs As String
        Dim FormulaSeq1 As String
        Dim FormulaSeq2 As String
    End Structure
    Friend Structure LS_ALCHEMY_QUERY_SQL_OUTPUTS_STRUCT
        Dim Count As Short
        Dim Item() As LS_ALCHEMY_QUERY_SQL_OUTPUTS_ITEM_STRUCT
        Dim FieldsNonFunctionsPresent As Boolean
        Dim FieldsFunctionsPresent As Boolean
    End Structure
    Friend Enum LS_ALCHEMY_QUERY_SQL_OUTPUT_MODE
        ''' <summary>
        ''' IS_FILE is 0, so a BulkTransfer whose Mode is never set reads as IS_FILE.
        ''' </summary>
        IS_FILE = 0
        IS_XML = 1
        IS_TABLE = 2
    End Enum
    Friend Structure LS_ALCHEMY_QUERY_SQL_STRUCT
        Dim Active As Boolean
        Dim SQLType As LS_ALCHEMY_QUERY_SQL_TYPE
        Dim SqlExecuteDirect As String
        Dim Outputs As LS_ALCHEMY_QUERY_SQL_OUTPUTS_STRUCT
        Dim Filters As LS_ALCHEMY_QUERY_SQL_FILTERS_STRUCT
        Dim Buffer As LS_ALCHEMY_QUERY_SQL_BUFFER_STRUCT
        Dim DeclareVar As LS_ALCHEMY_QUERY_SQL_DECLARE_STRUCT
        Dim BulkTransfer As LS_ALCHEMY_QUERY_SQL_DECLARE_BULK_TRANSFER_STRUCT
        Dim QueryMode As LS_ALCHEMY_QUERY_MODE
        Dim QueryModeSpecified As LS_ALCHEMY_QUERY_MODE
        Dim SuppressSQLExecution As Boolean
        Dim DebugMode As Boolean
        Dim SubStringMode As Boolean
        Dim SubStringAlaise As String
        Dim AllowVarParms As Boolean
        Dim FilterExtensions As Boolean
        Dim FilterSuppressBlankChar As Boolean
        Dim LookupMode As Boolean
        Dim LookupCodePath As String
        Dim LookupOption As String
        Dim HashMode As Boolean
        Dim VirtualTable As Boolean
        Dim TransformAxis As Boolean
    End Structure
    Friend Enum LS_ALCHEMY_QUERY_SQL_TYPE
        ''' <summary>
        ''' IS_SELECT is 0, the value of an unset SQLType.
        ''' </summary>
        IS_SELECT = 0
        IS_DELETE = 1
        IS_UPDATE = 2
        IS_INSERT = 3
        IS_EXECUTE = 4
    End Enum
    Friend Enum LS_ATOM_SQL_SECTION
        ''' <summary>
        ''' IS_NONE is 0, the value SQLSection holds until it is set.
        ''' </summary>
        IS_NONE = 0
        IS_OUTPUT = 1
        IS_WHERE = 2
        IS_GROUPBY = 3
    End Enum
#End Region
End Class
