' Engine internals that the csEngineBase files use and hold nowhere: the enums and structures
' as their callers use them.
Partial Friend Class csEngineBase

    Public Enum LS_SERVER_REG_SEARCH
        IS_NONE = 0
        IS_EQUAL = 1
        IS_SMALLER_THAN = 2
        IS_GREATER_THAN = 3
        IS_SMALLER_THAN_OR_EQUAL = 4
        IS_GREATER_THAN_OR_EQUAL = 5
        IS_NOT_EQUAL = 6
        IS_LIKE = 7
        IS_BEGINSWITH = 8
        IS_EQUAL_TO = IS_EQUAL
    End Enum

    Public Enum LS_SERVER_REG_COMMIT
        IS_AUTO = 0
        IS_INSERT = 1
        IS_UPDATE = 2
    End Enum

    Public Enum LS_SYNC_CLIENT
        IS_VERSIONS_SAME = 0
        IS_VERSIONS_DIFFERENT = 1
        IS_USER_APP_DATA_DIR_DOES_NOT_EXIST = 2
    End Enum

    Public Enum LS_CONNECT_OLAP_GEN
        IS_SETUP = 0
        IS_TABLE_CHECK = 1
        IS_DATABASE = 2
    End Enum

End Class

Partial Public Class csEngineConstants

    ''' <summary>
    ''' The registry hives that RegCommit and RegFind take, by their Win32 handle values.
    ''' </summary>
    Public Enum LS_REG As Integer
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_CURRENT_USER = &H80000001
    End Enum

    Public Enum LS_ENGINE_WIN_DIALOG_CAT
        IS_SYSTEM_WARNING = 0
        IS_SYSTEM_ERROR = 1
        IS_DEBUG = 2
        IS_MESSAGE = 3
    End Enum

End Class

Partial Friend Class csEngineBase

    Public Structure LS_TABLE_SCHEMA_ITEM_STRUCT
        Dim Owner As String
        Dim TableName As String
        Dim Database As String
    End Structure

    Public Structure LS_TABLE_SCHEMA_STRUCT
        Dim Count As Integer
        Dim Item() As LS_TABLE_SCHEMA_ITEM_STRUCT
    End Structure

    Public Structure LS_TREE_NODE_SECMASK_LIST_STRUCT
        Dim Count As Short
        Dim Max As Short
        Dim Item() As LS_TREE_NODE_SECMASK
    End Structure

    ''' <summary>
    ''' One node of the hierarchy tree (a row of lasAG_HTREE with its security masks).
    ''' </summary>
    Public Structure LS_TREE_NODE_ITEM_STRUCT
        Dim Category As Integer
        Dim NodeID As Integer
        Dim ParentID As Integer
        Dim NodeType As Short
        Dim NodeSubType As Short
        Dim Code As String
        Dim Title As String
        Dim Comments As String
        Dim LinkID() As Integer
        Dim Other As Integer
        Dim Other2 As Integer
        Dim ModifiedBy As String
        Dim Modified As Date
        Dim Locked As Boolean
        Dim Password As String
        Dim CRC As Integer
        Dim SecMasks As LS_TREE_NODE_SECMASK_LIST_STRUCT

        Public Sub Initialize()
            ReDim LinkID(2)
            SecMasks.Count = 0
            SecMasks.Max = 0
            ReDim SecMasks.Item(0)
        End Sub
    End Structure

    Public Structure LS_TREE_NODE_LIST_STRUCT
        Dim Count As Integer
        Dim Item() As LS_TREE_NODE_ITEM_STRUCT
    End Structure

End Class


Partial Friend Class csEngineBase

    ''' <summary>
    ''' Positions in a connection's ProductFlags array (1 to 10) beyond those that the
    ''' connection reader sets itself (1 DataPump, 2 VBM, 3 SYTAREL, 4 sub-connections attach).
    ''' </summary>
    Public Enum LS_ALCHEMY_PRODUCT_FLAG_CONSTANT
        lprfProductHasUsers = 5
    End Enum

    Public Enum EnumProductFlags
        IsOffLine = 6
    End Enum

    Public Enum LS_ALCHEMY_MODULES_ENUM
        LS_CUSTOM = csEngineConstants.LS_SERIAL_SUBMODULE.IS_VISION_CUSTOM_FENTENO
    End Enum

    ''' <summary>
    ''' The layout of a string blob file: a format id (9999) followed by the text.
    ''' </summary>
    Public Structure LS_BLOB_STRING_STRUCT
        Dim FormatID As Integer
        Dim Buffer As String
    End Structure

    ''' <summary>
    ''' Lets the user pick a folder. Returns True when the user cancels, False with Result set to
    ''' the chosen folder.
    ''' </summary>
    Public Function BrowseWindow(ByVal hwnd As Integer, ByVal Title As String, ByRef Result As String, ByVal BrowseFor As Integer, ByVal BrowseFlag As csEngineConstants.LS_BROWSE_FLAG) As Boolean
        Using Dialog As New System.Windows.Forms.FolderBrowserDialog
            Dialog.Description = Title
            If Result <> "" Then Dialog.SelectedPath = Result
            If Dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return True
            Result = Dialog.SelectedPath
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Clears the error state that an On Error handler left behind.
    ''' </summary>
    Public Sub ClearErrors()
        Err.Clear()
    End Sub

    ' The members below belong to the next step (issue 4): the serial check over all
    ' connections and the tree attribute tables. Until then they refuse.

    Public Function SerialOverallCheck() As Boolean
        Throw New NotImplementedException("SerialOverallCheck: the next step (issue 4)")
    End Function

    Public Function GetTreeAttrs(ByVal SqlCommand As String) As csEngineConstants.LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs
        Throw New NotImplementedException("GetTreeAttrs: the next step (issue 4)")
    End Function

    Public Function TreeAttrValueInsert(ByVal Category As Integer, ByVal NodeID As Integer, ByVal AttrID As Integer, ByVal Value As Object) As Integer
        Throw New NotImplementedException("TreeAttrValueInsert: the next step (issue 4)")
    End Function

    Public Function TreeAttrValueUpdate(ByVal Category As Integer, ByVal NodeID As Integer, ByVal AttrID As Integer, ByVal Value As Object) As Integer
        Throw New NotImplementedException("TreeAttrValueUpdate: the next step (issue 4)")
    End Function

End Class

''' <summary>
''' State shared by every engine object of the process: the loaded product definitions, the
''' user sessions and the sub-connection pool. Filled by the query engine (issue 4).
''' </summary>
Friend Module mdAlchemyThreadShared
    Friend curAlchemyDef As csAlchemyGlobal.LE_ALCHEMY_DEF_PRODUCT_STRUCT
    Friend curUserSession As csUserSessionList
    Friend curSubConnectionPool As csAlriVikubConnectionPoolList
    Friend curShareThreadLockObject As New Object
End Module

''' <summary>
''' One control tag of a user session product, with its column values (1 to Count).
''' </summary>
<Serializable()> Friend Class csUserSessionProductControlTagItem
    Public Code As String
    Public Count As Integer
    Public ColumnItem() As csUserSessionProductControlTagValue

    Public Sub Add(ByVal Code As String, ByVal Value As String)
        Count += 1
        ReDim Preserve ColumnItem(Count)
        ColumnItem(Count) = New csUserSessionProductControlTagValue
        ColumnItem(Count).Code = Code
        ColumnItem(Count).Value = Value
    End Sub
End Class

<Serializable()> Friend Class csUserSessionProductControlTagList
    Public Count As Integer
    Public Item() As csUserSessionProductControlTagItem

    Public Function Add() As csUserSessionProductControlTagItem
        Count += 1
        ReDim Preserve Item(Count)
        Item(Count) = New csUserSessionProductControlTagItem
        Return Item(Count)
    End Function
End Class

<Serializable()> Friend Class csUserSessionProductList
    Public Count As Integer
    Public Item() As csUserSessionProductItem

    Public Function Add() As csUserSessionProductItem
        Count += 1
        ReDim Preserve Item(Count)
        Item(Count) = New csUserSessionProductItem
        Return Item(Count)
    End Function
End Class

''' <summary>
''' The user sessions of the process (1 to Count). Creating a session belongs to the next
''' step (issue 4).
''' </summary>
<Serializable()> Friend Class csUserSessionList
    Public Count As Integer
    Public Item() As csUserSessionItem
    Public ThreadLockObject As New Object

    Public Function Add(ByVal UserCode As String, ByVal UserPassword As String, ByVal UserProfileCode As String, ByVal UserStateCaching As Boolean) As csUserSessionItem
        Throw New NotImplementedException("csUserSessionList.Add: the next step (issue 4)")
    End Function
End Class

''' <summary>
''' The pool of sub-connections (1 to Count). Its handling belongs to the next step (issue 4).
''' </summary>
<Serializable()> Friend Class csAlriVikubConnectionPoolList
    Public Count As Integer
    Public Item() As csAlriVikubConnectionPoolItem

    Public Sub FindIDbyIndex(ByVal Index As Short, ByRef ID As Integer)
        Throw New NotImplementedException("csAlriVikubConnectionPoolList.FindIDbyIndex: the next step (issue 4)")
    End Sub
End Class

Partial Public Class csAlchemyGlobal

    ''' <summary>
    ''' The lookup-join kinds of a field's SQLType, by their values in LE_ALCHEMY_SQLTYPE.
    ''' </summary>
    Friend Enum LS_ALCHEMY_SQL_TYPE
        IS_LOOKUPTEXTCODE_JOIN = LE_ALCHEMY_SQLTYPE.IS_LOOKUP_CODE
        IS_LOOKUPTEXTESC_JOIN = LE_ALCHEMY_SQLTYPE.IS_LOOKUP_DESCRIPTION
        IS_LOOKUPTEXTUTJOIN = LE_ALCHEMY_SQLTYPE.IS_LOOKUP_SHORT_DESCR
        IS_LOOKUP_IS_JOIN = LE_ALCHEMY_SQLTYPE.IS_JOIN_LOOKUP
    End Enum

End Class

''' <summary>
''' The page controls of paged queries: register, look up and release a page handle. Written
''' with the query execution in the next step (issue 4); until then they refuse.
''' </summary>
Friend Module mdAlchemyPageControl

    Friend Function PageControlQueryRegister(ByVal Handle As String, ByVal PageSize As Integer, ByVal ManualClose As Boolean) As csQueryPageControlItem
        Throw New NotImplementedException("PageControlQueryRegister: the next step (issue 4)")
    End Function

    Friend Function PageControlQueryGetDetails(ByVal Handle As String, ByRef LastPageNo As Integer, ByRef Completed As Boolean, ByRef Aborted As Boolean, ByRef FileNameBase As String) As Boolean
        Throw New NotImplementedException("PageControlQueryGetDetails: the next step (issue 4)")
    End Function

    Friend Function PageControlQueryRelease(ByVal Handle As String) As Boolean
        Throw New NotImplementedException("PageControlQueryRelease: the next step (issue 4)")
    End Function

End Module

Partial Public Class csDtoQuery

    ''' <summary>
    ''' Hands a query DTO to the query engine and returns the engine's feedback. Written with the
    ''' query engine in the next step (issue 4); until then it refuses.
    ''' </summary>
    Friend Function TransferQueryToAlchemy(ByRef pQueryItem As csDtoQueryItem, ByVal Validation As LS_QUERY_VALIDATION, ByVal TransferOnly As Boolean) As csDtoQueryFeedBackList
        Throw New NotImplementedException("TransferQueryToAlchemy: the next step (issue 4)")
    End Function

End Class

''' <summary>
''' Kinds of registry value that GetRegValue reads.
''' </summary>
Friend Class csRegistryRootConstants
    Public Const LS_WINDOWS_REGISTRY_TYPE_STRING As Integer = 1
    Public Const LS_WINDOWS_REGISTRY_TYPE_NUMBER As Integer = 4
End Class

Partial Friend Class csEngineBase

    ''' <summary>
    ''' Reads one registry value. Root is "HKLM" or "HKCU". Buffer receives the value as text;
    ''' a number value is also returned (0 when the value or key is missing).
    ''' </summary>
    Public Function GetRegValue(ByRef Buffer As String, ByVal Root As String, ByVal KeyPath As String, ByVal ValueName As String, ByVal ValueType As Integer) As Integer
        Dim Hive As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        If UCase(Root) = "HKCU" Then Hive = Microsoft.Win32.Registry.CurrentUser
        Buffer = ""
        Using Key As Microsoft.Win32.RegistryKey = Hive.OpenSubKey(KeyPath, False)
            If Key Is Nothing Then Return 0
            Dim Value As Object = Key.GetValue(ValueName)
            If Value Is Nothing Then Return 0
            Buffer = CStr(Value)
        End Using
        If ValueType = csRegistryRootConstants.LS_WINDOWS_REGISTRY_TYPE_NUMBER Then Return CInt(Val(Buffer))
        Return 0
    End Function

    ' The error-trap context that triad_set records: which subsystem and component the next
    ' trapped error belongs to, and the line (-1 when not known).
    Friend Const TRIAD_AGORA_FILESYS As Integer = 1
    Friend Const TRIAD_COMPID As Integer = 10
    Friend TriadSystem As Integer
    Friend TriadComponent As Integer
    Friend TriadLine As Integer

    Friend Sub triad_set(ByVal SystemID As Integer, ByVal ComponentID As Integer, ByVal LineNo As Integer)
        TriadSystem = SystemID
        TriadComponent = ComponentID
        TriadLine = LineNo
    End Sub

End Class
