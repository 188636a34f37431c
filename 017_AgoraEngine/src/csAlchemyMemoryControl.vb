Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class csAlchemyMemoryLS_ALCHEMY_PRODUCT_STRUCT

    Public Code As String = "" ''  As String Product code
    Public Description As String = "" ''  As String Product description
    Public Version As String = "" ''  As String Version
    Public Platforms As String = "" ''  As String Platforms available on
    Public SerialIndex As Integer ''  As Long Index used for serial nbr generation
    Public Author As String ''  As String Author of product list
    ''' <summary>
    ''' TreeLevel runs from 0 to 3, while LS_ALCHEMY_FILTER_ITEM_CAT numbers the same levels 1 to 4.
    ''' </summary>
    Public TreeLevel As Integer ''  As Long 0=Product , 1=Super, 2=Table, 3=Item
    Public DSN As String ''  As String
    Public Database As String ''    As String
    Public User As String ''  As String
    Public Password As String ''  As String
    Public Timeout As Integer ''  As Long
    Public Comments As String ''  As String
    Public Compiled As Date ''  As Date
    Public ProtectPassword As String ''  As String
    Public SqlInitialisation As String ''  As String
    Public SqlTerminate As String ''  As String
    Public SqlControlTags As String ''  As String
    Public SqlUserLookup As String ''  As String
    Public SqlTableCheck As String ''   As String
    Public HelpFile As String ''  As String
    Public BaseVersion As String ''  As String
    Public Reserve3 As Date ''  As Date
    Public Reserve4 As Integer ''  As Long
    Public Reserve5 As csAlchemyMemoryLS_ALCHEMY_PRODUCT_RESERVE_STRUCT ''  As LS_ALCHEMY_PRODUCT_RESERVE_STRUCT
    Public Reserve6(20) As Object '' (20)
    Dim _lib As csAlchemyMemoryFileLib

    Public Sub New(ByRef xLib As csAlchemyMemoryFileLib)
        _lib = xLib
        Reserve5 = New csAlchemyMemoryLS_ALCHEMY_PRODUCT_RESERVE_STRUCT(_lib)
    End Sub

    ''' <summary>
    ''' The field order here is the record layout. GetFromFile must read the same fields in the same
    ''' order, or every later field is misaligned. Unset string fields are written as zero length
    ''' and read back as "".
    ''' </summary>
    Public Sub WriteToFile(ByVal Filenum As Integer)

        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Code) ''  As String Product code
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Description) ''  As String Product description
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Version) ''  As String Version
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Platforms) ''  As String Platforms available on
        FilePut(Filenum, Me.SerialIndex, -1) ''  As Long Index used for serial nbr generation
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Author) ''  As String Author of product list
        FilePut(Filenum, Me.TreeLevel, -1) ''  As Long 0=Product , 1=Super, 2=Table, 3=Item
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.DSN) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Database) ''    As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.User) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Password) ''  As String
        FilePut(Filenum, Me.Timeout, -1) ''  As Long
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Comments) ''  As String
        FilePut(Filenum, Me.Compiled, -1) ''  As Date
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.ProtectPassword) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.SqlInitialisation) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.SqlTerminate) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.SqlControlTags) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.SqlUserLookup) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.SqlTableCheck) ''   As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.HelpFile) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.BaseVersion) ''  As String
        FilePut(Filenum, Me.Reserve3, -1) ''  As Date
        FilePut(Filenum, Me.Reserve4, -1) ''  As Long
        Me.Reserve5.WriteToFile(Filenum) ''  As LS_ALCHEMY_PRODUCT_RESERVE_STRUCT
        Dim Loopc As Integer
        ' Only slots 1 to 20 are stored. Slot 0 of Reserve6 is neither written nor read.
        For Loopc = 1 To 20
            FilePutObject(Filenum, Me.Reserve6(Loopc), -1) '' (20)
        Next Loopc
    End Sub

    Public Sub GetFromFile(ByVal Filenum As Integer)

        Me.Code = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String Product code
        Me.Description = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String Product description
        Me.Version = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String Version
        Me.Platforms = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String Platforms available on
        FileGet(Filenum, Me.SerialIndex, -1) ''  As Long Index used for serial nbr generation
        Me.Author = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String Author of product list
        FileGet(Filenum, Me.TreeLevel, -1) ''  As Long 0=Product , 1=Super, 2=Table, 3=Item
        Me.DSN = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.Database = _lib.GetStringFromBinaryOpenedFile(Filenum) ''    As String
        Me.User = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.Password = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        FileGet(Filenum, Me.Timeout, -1) ''  As Long
        Me.Comments = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        FileGet(Filenum, Me.Compiled, -1) ''  As Date
        Me.ProtectPassword = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.SqlInitialisation = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.SqlTerminate = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.SqlControlTags = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.SqlUserLookup = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.SqlTableCheck = _lib.GetStringFromBinaryOpenedFile(Filenum) ''   As String
        Me.HelpFile = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.BaseVersion = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        FileGet(Filenum, Me.Reserve3, -1) ''  As Date
        FileGet(Filenum, Me.Reserve4, -1) ''  As Long
        ' A new instance is built with the library this record holds before its fields are read.
        Me.Reserve5 = New csAlchemyMemoryLS_ALCHEMY_PRODUCT_RESERVE_STRUCT(_lib) ''  As LS_ALCHEMY_PRODUCT_RESERVE_STRUCT
        Me.Reserve5.GetFromFile(Filenum) ''  As LS_ALCHEMY_PRODUCT_RESERVE_STRUCT
        Dim Loopc As Integer
        For Loopc = 1 To 20
            FileGetObject(Filenum, Me.Reserve6(Loopc), -1) '' (20)
        Next Loopc
    End Sub
End Class
Friend Class csAlchemyMemoryLS_ALCHEMY_FILE_STRUCT

    Public HeaderTag As String ''  As String
    Public FileType As String ''  As String
    Public ProductCode As String ''  As String
    Public ProductDescription As String ''  As String
    Public DateStamp As Date ''  As Date
    Public Buffer As String ''  As String
    Public RecordCount As Integer ''  As Long
    Public Reserve1 As Object ''  As Variant
    Public Reserve2 As Object ''  As Variant
    Dim _lib As csAlchemyMemoryFileLib

    Public Sub New(ByRef xLib As csAlchemyMemoryFileLib)
        _lib = xLib
    End Sub

    ''' <summary>
    ''' Field order here is the header layout and must match GetFromFile.
    ''' </summary>
    Public Sub WriteToFile(ByVal Filenum As Integer)

        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.HeaderTag) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.FileType) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.ProductCode) ''  As String
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.ProductDescription) ''  As String
        FilePut(Filenum, Me.DateStamp, -1) ''  As Date
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Me.Buffer) ''  As String
        FilePut(Filenum, Me.RecordCount, -1) ''  As Long
        FilePutObject(Filenum, Me.Reserve1, -1) ''  As Variant
        FilePutObject(Filenum, Me.Reserve2, -1) ''  As Variant
    End Sub

    Public Sub GetFromFile(ByVal Filenum As Integer)

        ' If the file is already at its end, nothing is read and the fields keep their current
        ' values. The check is made only once, before the first field.
        If EOF(Filenum) Then Exit Sub
        Me.HeaderTag = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.FileType = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.ProductCode = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        Me.ProductDescription = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        FileGet(Filenum, Me.DateStamp, -1) ''  As Date
        Me.Buffer = _lib.GetStringFromBinaryOpenedFile(Filenum) ''  As String
        FileGet(Filenum, Me.RecordCount, -1) ''  As Long
        FileGetObject(Filenum, Me.Reserve1, -1) ''  As Variant
        FileGetObject(Filenum, Me.Reserve2, -1) ''  As Variant
    End Sub
End Class
Friend Class csAlchemyMemoryFileLib

    Public Function GetVariantFromBinaryOpenedFile(ByVal FileNum As Integer) As Object

        Dim byteVal As Byte
        Dim doubleVal As Double
        Dim dateVal As Date
        Dim varType As Short
        ' Every value starts with a 2-byte VB VarType tag. The payload size depends on the tag.
        FileGet(FileNum, varType, -1)
        Dim longVal As Integer
        Dim singleVal As Single
        Select Case varType
            ' Empty (0) and Null (1) both return Nothing, so a caller cannot tell them apart.
            Case 0 ' Empty
                Return Nothing
            Case 1 ' Null
                Return Nothing
            Case 2 ' Integer
                ' The 2-byte payload is read into the tag variable itself and returned as a Short.
                FileGet(FileNum, varType, -1)
                Return varType
            Case 3 ' Long
                FileGet(FileNum, longVal, -1)
                Return longVal
            Case 4 ' Single
                FileGet(FileNum, singleVal, -1)
                Return singleVal
            Case 5 ' Double
                FileGet(FileNum, doubleVal, -1)
                Return doubleVal
            Case 7 ' Date
                FileGet(FileNum, dateVal, -1)
                Return dateVal
            Case 8 ' String
                Return GetStringFromBinaryOpenedFile(FileNum)
            Case 11 ' Boolean
                FileGet(FileNum, varType, -1)
                Return varType <> 0
            Case 17 ' Byte
                FileGet(FileNum, byteVal, -1)
                Return byteVal
        End Select
        ' Tags not listed return Nothing, and nothing past the tag is read.
        Return Nothing
    End Function
    ''' <summary>
    ''' The length prefix counts bytes in Encoding.Default, not characters.
    ''' GetStringFromBinaryOpenedFile must read the same prefix forms in the same order.
    ''' </summary>
    Public Sub PutStringToBinaryOpenedFileVB6Style(ByVal filenum As Integer, ByVal strg As String)

        Dim length As Short

        ' A null string is written as a zero length with no bytes, so it reads back as "", not
        ' Nothing.
        If strg Is Nothing Then
            length = 0
            FilePut(filenum, length, -1)
            Return
        End If

        length = 0
        Dim strLength As Integer = System.Text.Encoding.Default.GetByteCount(strg)
        ' Counts up to Short.MaxValue (32767) fit in the 2-byte prefix. Larger counts write -1 and
        ' then the full Integer, e.g. 40000 bytes give -1 followed by 40000.
        If strLength > Short.MaxValue Then
            length = -1
            FilePut(filenum, length, -1)
            FilePut(filenum, strLength, -1)
        Else
            length = CShort(strLength)
            FilePut(filenum, length, -1)
        End If
        FilePut(filenum, strg, -1, False)
    End Sub
    ''' <summary>
    ''' Reads a string in the layout the writer below produces: a Short byte count, or -1 followed
    ''' by an Integer count, then the bytes. The result is never Nothing; a stored null comes back
    ''' as "".
    ''' </summary>
    Function GetStringFromBinaryOpenedFile(ByVal FileNum As Integer) As String
        Dim length As Short
        Dim length2 As Integer
        Dim strg As String = ""

        FileGet(FileNum, length, -1)
        ' A -1 marker means a 4-byte length follows. If that length is also -1, no bytes are read
        ' and "" is returned.
        If length = -1 Then
            FileGet(FileNum, length2, -1)
            If length2 <> -1 Then
                ' Seek is 1-based, so LOF - Seek + 1 is the number of bytes left. A negative
                ' length, or one past the end of the file, raises VB error 62 (input past end of
                ' file) before any buffer is allocated.
                If length2 < 0 OrElse length2 > LOF(FileNum) - Seek(FileNum) + 1 Then
                    Err.Raise(62)
                End If
                strg = Space(length2)
            End If
        ElseIf length < 0 Then
            ' Any other negative Short is taken as an unsigned 16-bit count, e.g. -2 gives 65534
            ' and -32768 gives 32768. The writer never emits these values because it switches to
            ' the -1 form above 32767.
            length2 = 65536 + length
            strg = Space(length2)
        Else
            strg = Space(CInt(length))
        End If
        FileGet(FileNum, strg, -1, False)
        Return strg
    End Function
    ''' <summary>
    ''' The header is a Short dimension count (0 or 1), then the upper bound, then the lower bound.
    ''' For example, bounds 1..20 write 1, 20, 1. An empty range (lbound &gt; ubound) writes only
    ''' the 0.
    ''' </summary>
    Public Sub WriteSingleDimensionArrayHeader(ByVal FileNum As Integer, ByVal lbound As Integer, ByVal ubound As Integer)
        If lbound > ubound Then
            Dim i As Short
            i = 0
            FilePut(FileNum, i, -1)
        Else
            Dim i As Short
            i = 1 'single dimension array
            FilePut(FileNum, i, -1)
            FilePut(FileNum, ubound, -1)
            FilePut(FileNum, lbound, -1)
        End If
    End Sub
    ''' <summary>
    ''' An empty array comes back with both bounds set to -1. Bounds are read upper first, matching
    ''' WriteSingleDimensionArrayHeader.
    ''' </summary>
    Public Sub GetSingleDimensionArrayHeader(ByVal FileNum As Integer, ByRef lbound As Integer, ByRef ubound As Integer)
        Dim i As Short

        FileGet(FileNum, i, -1)
        If i = 0 Then ' a zero length array 
            lbound = -1
            ubound = -1
        ElseIf i = 1 Then ' a single dimensioned array
            FileGet(FileNum, ubound, -1)
            FileGet(FileNum, lbound, -1)
        Else
            ' Any dimension count other than 0 or 1 stops the read with this custom error.
            Err.Raise(394575, , "Array was not single dimensional")
        End If
    End Sub

End Class
#Region "Constants Classes"

Public Class csAlchemyConstants
    ' The client settings group where an exported query buffer is kept.
    Public Const LS_ALV As String = "LS_ALV"
    ''Public enumurations
    Public Enum LS_ALCHEMY_FILTER_ITEM_CAT
        IS_PRODUCT = 1
        IS_SUPER = 2
        IS_TABLE = 3
        IS_ITEMS = 4
    End Enum
    Public Enum LS_ALCHEMY_QUERY_MODE
        IS_DATA_LINK = 1
        IS_SUMMARY_LINK = 2
        IS_SUMMARY_REPORT = 3
        IS_DETAIL_REPORT = 4
        IS_TASK = 6
        IS_PROMPT = 9
        IS_NONE = 0
    End Enum
    Public Enum LS_ALCHEMY_EXECUTIVE_MODE
        IS_NONE = 0
        IS_PRIMARY = 1
        IS_DRILLDOWN = 2
        IS_EXPAND = 3
        IS_BREAKOUT = 4
        IS_TRANSACTIONS = 5
    End Enum
    Public Enum LS_ALCHEMY_QUERY_CHECK
        IS_OK = 0
        IS_INVALID_BUFFER = 1
        ' Product checking
        IS_INVALID_PRODUCT_CODE = 10
        IS_INVALID_TABLE_CODE = 11
        ' Super checking
        IS_INVALID_SUPER_CODEPATH = 20
        IS_INVALID_SUPER_VALUE = 21
        ' Extraction Filter checking
        IS_INVALID_FILTER_CODEPATH = 30
        IS_INVALID_FILTER_VALUE = 31
        ' Extraction Output checking
        IS_INVALID_OUTPUT_CODEPATH = 40
        'Template save checking
        IS_TEMPLATE_NOT_FOUND = 50
    End Enum
    Public Enum LS_ALCHEMY_QUERY_ERROR_REPORT
        ' Product error reports
        IS_PRODUCT_INVALID = 1
        IS_PRODUCT_ACCESS_DENIED = 2
        ' Table error reports
        IS_TABLE_INVALID = 3
        ' Filter error reports
        IS_FILTER_CODE_PATH = 4
        IS_FILTER_VALUE = 5
        ' Output error reports
        IS_OUTPUT_CODE_PATH = 6
        IS_OUTPUT_NONE = 7

        IS_CUSTOM = 8
    End Enum
    Public Enum LS_ALCHEMY_QUERY_FEED_BACK
        '' Filters
        IS_FILTER_ADD = 100
        IS_FILTER_DELETE = 101
        IS_FILTER_ERROR = 110
        '' Outputs
        IS_OUTPUT_ADD = 200
        IS_OUTPUT_DELETE = 201
        IS_OUTPUT_ERROR = 210
        '' Special feedbacks
        IS_MESSAGE_ONLY = 300
        '' Unknowns
        IS_GENERAL_ERROR = 900
    End Enum
    Public Enum LE_ALCHEMY_UDO_AUTO_TYPE
        IS_DEFAULT = 0
        IS_SPLIT_DATE = 1
        IS_SPLIT_PERIOD = 2
        IS_COMBINATION = 3
    End Enum
    Public Enum LS_ALCHEMY_FIELD_RANGE
        ' No range
        IS_DENIED = 0
        IS_SINGLE = 1
        IS_RANGE = 2
    End Enum
    ''' <summary>
    ''' Values 2 to 8 match VB VarType codes. The extended and filter values sit well above them to
    ''' avoid clashes.
    ''' </summary>
    Public Enum LS_ALCHEMY_FIELD_VARTYPE
        '' VB variant vartypes
        IS_STRING = 8
        IS_DATE = 7
        IS_CURRENCY = 6
        IS_LONG = 3
        IS_SINGLE = 4
        IS_INTEGER = 2
        IS_DOUBLE = 5
        '' Extended types
        IS_PERCENT = 90
        IS_PERIOD = 100
        IS_DATETIME = 110
        IS_DATETIME_SEC = 111
        IS_TIME = 112
        IS_TIME_SEC = 113
        '' Special filter options
        IS_CONDITION_FILTER_INCLUDE = 200
        IS_CONDITION_FILTER_EXCLUDE = 201
        '' Nodes
        IS_NODE = 500
        '' Names the query and category controls (011) use
        LS_ALCHEMY_FIELD_VARTYPE_STRING = IS_STRING
        LS_ALCHEMY_FIELD_VARTYPE_CURRENCY = IS_CURRENCY
        LS_ALCHEMY_FIELD_VARTYPE_PERIOD = IS_PERIOD
        LS_ALCHEMY_FIELD_VARTYPE_INTEGER = IS_INTEGER
        LS_ALCHEMY_FIELD_VARTYPE_LONG = IS_LONG
        LS_ALCHEMY_FIELD_VARTYPE_SINGLE = IS_SINGLE
        LS_ALCHEMY_FIELD_VARTYPE_DATE = IS_DATE
        LS_ALCHEMY_FIELD_VARTYPE_TIME = IS_TIME
        LS_ALCHEMY_FIELD_VARTYPE_PERCENT = IS_PERCENT
        LS_ALCHEMY_FIELD_VARTYPE_DECIMAL = 600
        LS_ALCHEMY_FIELD_VARTYPE_SHORT = 601
        LS_ALCHEMY_FIELD_VARTYPE_DATE_CALENDAR = 602
        LS_ALCHEMY_FIELD_VARTYPE_DATE_FISCAL = 603
        LS_ALCHEMY_FIELD_VARTYPE_TIMESTAMP = 604
        LS_DATATYPE_ALFANUM = IS_STRING
        LS_DATATYPE_MONEY = IS_CURRENCY
        LS_DATATYPE_AGORA_PERIOD = IS_PERIOD
        LS_DATATYPE_DECIMAL = LS_ALCHEMY_FIELD_VARTYPE_DECIMAL
        LS_DATATYPE_INT16 = LS_ALCHEMY_FIELD_VARTYPE_SHORT
        LS_DATATYPE_INT32 = IS_LONG
        LS_DATATYPE_INT64 = 605
        LS_DATATYPE_SINGLE = IS_SINGLE
        LS_DATATYPE_DATE = IS_DATE
        LS_DATATYPE_DATETIME = IS_DATETIME
        LS_DATATYPE_TIME = IS_TIME
        LS_DATATYPE_TIMESPAN = 606
        LS_DATATYPE_PERCENT = IS_PERCENT
        Agora_DATETIME = IS_DATETIME
        [String] = IS_STRING
        DecimalType = LS_ALCHEMY_FIELD_VARTYPE_DECIMAL
        Number = 607
        BitField = 608
        [Boolean] = 609
        IMAGE_VARCHAR = 610
        LARGE_VARCHAR = 611
        TEXT_VARCHAR = 612
        '' Names the query tool (051) uses; its tree shows batch numbers under code 90.
        LS_VT_CUR = IS_CURRENCY
        LS_VT_DATE = IS_DATE
        LS_VT_DATE_TIME = IS_DATETIME
        LS_VT_TIME_STAMP = IS_DATETIME_SEC
        LS_VT_TIME = IS_TIME
        LS_VT_TIME_SEC = IS_TIME_SEC
        LS_VT_BATCHNO = IS_PERCENT
    End Enum
    Public Enum LS_ALCHEMY_FIELD_CUBE_CATEGORY
        IS_VALUE = 1
        IS_VALUE_WITH_DESCRIPTION = 2
        IS_VALUE_HIERARCHY = 3
        IS_DIMENSION = 4
        IS_MEASURES = 5
    End Enum
    Public Enum LS_ALCHEMY_FILTER_COMPARE
        IS_NONE = 0
        IS_EQUAL = 1
        IS_BETWEEN = 2
        IS_NOT_BETWEEN = 3
        IS_GREATER_THAN = 4
        IS_GREATER_THAN_OR_EQUAL = 5
        IS_LESS_THAN = 6
        IS_LESS_THAN_OR_EQUAL = 7
        IS_NOT_EQUAL = 8
        IS_NULL = 9
        IS_NOT_NULL = 10
        IS_ALL = 11
        IS_LIKE = 12
        IS_NOT_LIKE = 13
        IS_HIERARCHY_OPTION_GLOBAL = 120
    End Enum
    Public Enum LS_ALCHEMY_FILTER_LIST_COL
        IS_DESCRIPTION = 0
        IS_FROM_VALUE = 1
        IS_TO_VALUE = 2
        IS_FROM_VALUE_RESOLVED = 3
        IS_TO_VALUE_RESOLVED = 4
        IS_LINK_CODE = 5
    End Enum
    ''' <summary>
    ''' IS_RANGE_BALANCE_CAL_START (1) and IS_RANGE_BALANCE_CAL_END (8) share their values with
    ''' IS_SUM and IS_DISTINCT_AVERAGE, so the range 1 to 8 inclusive covers exactly the aggregate
    ''' functions. A new aggregate placed outside that range falls out of the balance range.
    ''' </summary>
    Public Enum LS_ALCHEMY_EXTRACT_MODE
        IS_NONE = 0
        IS_NONE_REVERSE_SIGN = -98
        '' Use for balance cal start
        IS_RANGE_BALANCE_CAL_START = 1
        '' Main range functions applied when cubing
        IS_SUM = 1
        IS_COUNT = 2
        IS_AVERAGE = 3
        IS_MIN = 4
        IS_MAX = 5
        IS_DISTINCT_SUM = 6
        IS_DISTINCT_COUNT = 7
        IS_DISTINCT_AVERAGE = 8
        '' use for balance cal end
        IS_RANGE_BALANCE_CAL_END = 8
        '' Main calculations
        IS_CALCULATED_FIELD = 9
        IS_FILTERED_COLUMN = 10
        '' Resolve a lookup
        IS_LOOKUP_CODE = 20
        IS_LOOKUP_DESC = 21
        IS_LOOKUP_SHORT_DESC = 22
        ''Nodes
        IS_PLACE_HOLDER = 99
        '' Hierarchy functions (all start with the name IS_HIERARCHY)
        '' This must be the since all these words will be used
        '' for resolution into the hierarchy as well.
        '' Never change this code without changes to the v_element_result_calc
        '' which requires specific level types.
        IS_HIERARCHY_STUFF_START = 200
        ' Use for hierarchy LEVELS
        IS_HIERARCHY_LEVEL_1 = 201
        IS_HIERARCHY_LEVEL_2 = 202
        IS_HIERARCHY_LEVEL_3 = 203
        IS_HIERARCHY_LEVEL_4 = 204
        IS_HIERARCHY_LEVEL_5 = 205
        IS_HIERARCHY_LEVEL_6 = 206
        IS_HIERARCHY_LEVEL_7 = 207
        IS_HIERARCHY_LEVEL_8 = 208
        IS_HIERARCHY_LEVEL_9 = 209
        IS_HIERARCHY_LEVEL_N = 299
        IS_HIERARCHY_LEVEL_X = 399
        '' Use for hiearchy Drilldowns
        IS_HIERARCHY_DRILL_MODE = 400
        '' End of hierarchy stuff
        IS_HIERARCHY_STUFF_END = 499
        '' Extract option for on columns
        IS_ON_COLUMNS_NONE = 1000
        ''' <summary>
        ''' Each on-columns code is 1000 plus its lookup code, e.g. 1020 = 1000 + IS_LOOKUP_CODE
        ''' (20).
        ''' </summary>
        IS_ON_COLUMNS_LOOKUP_CODE = 1020
        IS_ON_COLUMNS_LOOKUP_DESC = 1021
        IS_ON_COLUMNS_LOOKUP_SHORT_DESC = 1022
        '' __Start Of Seqment_
        IS_SEQMENT_START = 10000
        ''' <summary>
        ''' Values from 10000 to 19999 are reserved as a segment block.
        ''' </summary>
        IS_SEQMENT_END = 19999
        '' The plain value (no aggregate), as the query controls (011) name it
        ACT_VALUE = IS_NONE
    End Enum
    Public Enum LS_ALCHEMY_SORT
        '' default for UI and templates
        IS_DONT_CARE = 0
        ''' <summary>
        ''' IS_DONT_CARE and IS_ASCENDING are both 0, and DEFAULT_ITEMS equals IS_DESCENDING (1), so
        ''' these cannot be told apart by value.
        ''' </summary>
        IS_ASCENDING = 0
        IS_DESCENDING = 1
        '' defaults
        DEFAULT_ITEMS = 1
        MAX_ITEMS = 10
    End Enum
    Public Enum LS_ALCHEMY_OUTPUT_POST_PROCESS
        IS_NOT_SET = 0
        IS_USE_PREVIOUS_VALUES = 1
        IS_USE_CURRENT_VALUES = 2
        IS_MOVE_NEXT = 3
        IS_FORCE_EOF = 4
    End Enum
    Public Enum LS_ALCHEMY_NUM_FORMAT
        IS_NORMAL = 0
        IS_FORCE_DECPLACES = 1
        IS_CURRENCY = 2
        IS_CURRENCY_WITH_NO_SYMBOL = 3
        IS_CURRENCY_CONTROL_PANEL = 5
    End Enum
    Public Enum LS_FORMAT_HIDE_SHOW
        '' use IS_DEFAULT for show during the defition component
        '' use IS_SHOW_COLUMN / ROW _ LS_ALCHEMY_FORMAT_CODE during output(print)
        IS_DEFAULT = 0
        IS_HIDE_ROW = 1
        IS_SHOW_ROW = 2
        IS_HIDE_COLUMN = 3
        IS_SHOW_COLUMN = 4
    End Enum
    Public Enum LS_ALCHEMY_LOOKUP
        IS_NONE = 0
        IS_FIXED = 1
        IS_SQL = 2
        IS_FIXED_HIERARCHY = 3
        IS_SQL_HIERARCHY = 4
        IS_LS_CODE_TABLES = IS_FIXED
        IS_USER_CODE_TABLES = IS_SQL
    End Enum
    Friend Enum LS_ALCHEMY_GUI_WINDOW
        IS_PRODUCT_LIST = 100
        IS_TABLE_LIST = 120
        IS_TABLE_HIERARCHY = 121
        IS_FIXED_LOOKUP = 130
        IS_FIXED_HIERARCHY = 131
        IS_SQL_LIST = 140
        IS_SQL_HIERARCHY = 150
        IS_PERIOD = 200
        IS_DATE = 210
        IS_NUMBER = 220
        IS_STRING = 230
        IS_QUERY_EXTRACT_TYPE = 300
        IS_QUERY_SORT = 310
        IS_QUERY_USER_DEFINED_FIELD = 320
        IS_MESSAGE = 400
        IS_QUESTION = 405
        IS_QUERY_ERROR = 410
        IS_OPTIONS = 500
        IS_OPTIONS_WITH_CHECKBOXS = 510
        IS_STATUS_WINDOW_OPEN = 600
        IS_STATUS_WINDOW_UPDATE = 601
        IS_STATUS_WINDOW_CLOSE = 602
        IS_MENU_SIMPLE = 700
        IS_SORTING = 800
        IS_SYSTEM_ERROR = 910
    End Enum
    ''' <summary>
    ''' IS_OK through IS_NO use the same numbers as MsgBoxResult (OK 1, Cancel 2, Abort 3, Yes 6, No
    ''' 7).
    ''' </summary>
    Friend Enum LS_ALCHEMY_GUI_STATUS
        IS_OK = 1
        IS_CANCELLED = 2
        IS_ABORT = 3
        IS_YES = 6
        IS_NO = 7
        IS_REFRESH = 8
        IS_ERROR = 99
        IS_BUTTON_1 = 101
        IS_BUTTON_2 = 102
        IS_BUTTON_3 = 103
    End Enum
    Friend Enum LS_ALCHEMY_TEMPLATE_MODE
        IS_SAVE = 1
        IS_OPEN = 2
    End Enum
    Friend Enum LS_ALCHEMY_TEMPLATE_STATUS
        IS_TEMPLATE_WAS_LOADED = 2
        IS_TEMPLATE_WAS_SAVED = 3
        IS_NEW_QUERY = 4
        IS_CANCELLED = 99
    End Enum

End Class

#End Region 'Constants Classes
