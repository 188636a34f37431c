<Assembly: Runtime.CompilerServices.InternalsVisibleTo("Agora.Engine.Tests")>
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
    ''' The highest code of LS_APPLICATION (MAX_COUNT is the highest that the serial keys hold): the
    ''' bound of a module's per-application users, so that every application of the enum can be
    ''' allocated.
    ''' </summary>
    Public Shared ReadOnly LS_APPLICATION_HIGHEST As Integer = System.Linq.Enumerable.Max(CType([Enum].GetValues(GetType(LS_APPLICATION)), Integer()))

    ''' <summary>
    ''' The query tool's (051) tree nodes: the engine's tree items that open and close a mandatory
    ''' group and that hold a superfield, and the tool's own node categories, which share the values
    ''' of the lookup hierarchy items its tree dispatches on.
    ''' </summary>
    Public Enum LS_DATALINK_TREE_NODE_CATEGORY
        nd_mandatory_path = csDtoTree.LS_TREE_NODE_CATEGORY.IS_GROUP_START
        nd_copy_path = csDtoTree.LS_TREE_NODE_CATEGORY.IS_GROUP_END
        nd_superfield_value = csDtoTree.LS_TREE_NODE_CATEGORY.IS_SUPER_FIELD
        nd_table = csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.table
        nd_branch = csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.group
        nd_fenteno = csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.fenteno
        nd_field_list = csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.fenteno_group
    End Enum

    ''' <summary>
    ''' Positions in the query tool's (051) tree image list: branches and superfield values as the
    ''' tool shows them (2 and 10); folders and tables after its highest stock image.
    ''' </summary>
    Public Enum LS_IMAGE_INDEX
        img_branch_folder = 2
        img_superfield_value = 10
        img_folder = 21
        img_table = 22
    End Enum

    ''' <summary>
    ''' The feedback categories the query tool (051) stops on.
    ''' </summary>
    Public Enum LS_DATALINK_USER_MESSAGE_CATEGORY
        um_user_validate = csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_USER_NOT_LOGGED_ON
        um_structure_version_mismatch = 1000
    End Enum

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

    ''' <summary>
    ''' The serial check over all connections: loads each module's serial details from the server
    ''' register, compares the stored key with the key the details give, and marks expired,
    ''' soon-expiring and invalid modules. A connection without a valid key runs in demo mode,
    ''' and so does the system when its primary connection has none. The result is gathered into
    ''' curSerialisation. Returns True when any key is invalid or expired.
    ''' </summary>
    Public Function SerialOverallCheck() As Boolean
        Dim c, m As Short
        Dim AnyValid As Boolean

        With curSerialisation
            .DemoMode = False
            .SerialKeyInvalid = False
            .ExpiredWarningRequired = False
            .ExpirySoonWarningRequired = False
            .ExpirySoonDays = 0
            .ExpiryProductDescription = ""
            .LicenseeNoIsNotUniform = False
            .LicenseeNo = ""
        End With

        For c = 1 To curcon.Count
            AnyValid = False
            For m = 1 To curcon.Item(c).Serial.Modules.Count
                If SerialModuleDetailsLoad(c, m) Or Trim(curcon.Item(c).Serial.Modules.Item(m).SerialKey) = "" Then
                    curcon.Item(c).Serial.Modules.Item(m).SerialKeyInvalid = False
                    curcon.Item(c).Serial.Modules.Item(m).Expired = False
                Else
                    Dim Key As String = SerialModuleGenerateKey(c, m)
                    With curcon.Item(c).Serial.Modules.Item(m)
                        .SerialKeyInvalid = (Key <> .SerialKey)
                        .Expired = (.ExpiryDate <> DateTime.FromOADate(0) And .ExpiryDate < Today)
                        .ExpiresSoonDays = CInt(DateDiff(DateInterval.Day, Today, .ExpiryDate))
                        .ExpiresSoon = (.ExpiryDate <> DateTime.FromOADate(0) And Not .Expired And .ExpiresSoonDays <= .WarningNoOfDays)
                        If Not .SerialKeyInvalid And Not .Expired Then AnyValid = True
                        If .SerialKeyInvalid Then curSerialisation.SerialKeyInvalid = True
                        If .Expired Then
                            curSerialisation.ExpiredWarningRequired = True
                            curSerialisation.ExpiryProductDescription = curcon.Item(c).ProductDesc
                        ElseIf .ExpiresSoon Then
                            curSerialisation.ExpirySoonWarningRequired = True
                            curSerialisation.ExpirySoonDays = .ExpiresSoonDays
                            curSerialisation.ExpiryProductDescription = curcon.Item(c).ProductDesc
                        End If
                        If .LicenseeNo <> "" Then
                            If curSerialisation.LicenseeNo <> "" And curSerialisation.LicenseeNo <> .LicenseeNo Then curSerialisation.LicenseeNoIsNotUniform = True
                            curSerialisation.LicenseeNo = .LicenseeNo
                        End If
                    End With
                End If
            Next
            curcon.Item(c).Serial.DemoMode = Not AnyValid
            If curcon.Item(c).UseAsPrimary And Not AnyValid Then curSerialisation.DemoMode = True
        Next
        curSerialisation.InitializeDone = True

        Return curSerialisation.SerialKeyInvalid Or curSerialisation.ExpiredWarningRequired
    End Function

    ''' <summary>
    ''' The tree attributes that the query (Category, AttrID, Code, AttributeType, Description,
    ''' ChildCount, as TreeAttrFind builds it) returns from the primary connection, 1 to Count.
    ''' </summary>
    Public Function GetTreeAttrs(ByVal SqlCommand As String) As csEngineConstants.LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs
        Dim Result As csEngineConstants.LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs
        Dim Reader As IDataReader = Nothing

        ReDim Result.Item(0)
        Try
            ConnectOpenIDataReaderPrimary(Reader, SqlCommand)
            While Reader.Read()
                Result.Count += 1
                Result.Max = Result.Count
                ReDim Preserve Result.Item(Result.Count)
                With Result.Item(Result.Count)
                    .Category = CInt(Reader(0))
                    .AttrID = CInt(Reader(1))
                    .Code = RTrim(CStr(Reader(2)))
                    .AttributeType = CType(CInt(Reader(3)), csEngineConstants.LS_FILE_ATTRIBUTE_TYPE)
                    .Description = RTrim(CStr(Reader(4)))
                    .ChildCount = CInt(Reader(5))
                End With
            End While
        Catch ex As Exception
            SystemWarning("GetTreeAttrs", ex.Message & vbLf & SqlCommand)
        Finally
            sql_IDataReaderClose(Reader)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' The value column of lasAG_HTREEATTRVALUE that a value goes in: DateValue for a date,
    ''' NumberValue for a number, else StringValue.
    ''' </summary>
    Private Shared Function TreeAttrValueColumn(ByVal Value As Object) As String
        If TypeOf Value Is Date Then Return "DateValue"
        If TypeOf Value Is String OrElse Value Is Nothing Then Return "StringValue"
        If IsNumeric(Value) Then Return "NumberValue"
        Return "StringValue"
    End Function

    Private Function TreeAttrValueExecute(ByVal SqlCommand As String, ByVal ParamArray Values() As Object) As Integer
        Dim Cmd As IDbCommand = curcon.Item(curcon.PrimaryIndex).db.IdbConnection.CreateCommand()
        Try
            sql_TableSchemaResolve(SqlCommand)
            Cmd.CommandText = SqlCommand
            For Each Value As Object In Values
                Dim Parm As IDbDataParameter = Cmd.CreateParameter()
                Parm.Value = If(Value, DBNull.Value)
                Cmd.Parameters.Add(Parm)
            Next
            Return Cmd.ExecuteNonQuery()
        Finally
            Cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Stores a node's attribute value. Returns the rows written.
    ''' </summary>
    Public Function TreeAttrValueInsert(ByVal Category As Integer, ByVal NodeID As Integer, ByVal AttrID As Integer, ByVal Value As Object) As Integer
        Return TreeAttrValueExecute("INSERT INTO lasAG_HTREEATTRVALUE (NodeID, AttrID, " & TreeAttrValueColumn(Value) & ") VALUES (?, ?, ?)", NodeID, AttrID, Value)
    End Function

    ''' <summary>
    ''' Replaces a node's attribute value (storing it when the node has none yet). Returns the
    ''' rows written.
    ''' </summary>
    Public Function TreeAttrValueUpdate(ByVal Category As Integer, ByVal NodeID As Integer, ByVal AttrID As Integer, ByVal Value As Object) As Integer
        TreeAttrValueExecute("DELETE FROM lasAG_HTREEATTRVALUE WHERE NodeID = ? AND AttrID = ?", NodeID, AttrID)
        Return TreeAttrValueInsert(Category, NodeID, AttrID, Value)
    End Function

End Class

''' <summary>
''' State shared by every engine object of the process: the loaded product definitions, the
''' user sessions and the sub-connection pool. Filled by the query engine.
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
''' The user sessions of the process (1 to Count).
''' </summary>
<Serializable()> Friend Class csUserSessionList
    Public Count As Integer
    Public Item() As csUserSessionItem
    Public ThreadLockObject As New Object

    ''' <summary>
    ''' Gives the session for a user logon: with state caching, the inactive session that the
    ''' same user left (marked SessionInReused, its products kept); else an inactive slot made
    ''' new, or a new slot at the end. The caller fills it and marks it active.
    ''' </summary>
    Public Function Add(ByVal UserCode As String, ByVal UserPassword As String, ByVal UserProfileCode As String, ByVal UserStateCaching As Boolean) As csUserSessionItem
        Dim i As Integer

        If UserStateCaching Then
            For i = 1 To Count
                If Item(i) IsNot Nothing AndAlso Not Item(i).Active AndAlso UCase(Item(i).UserCode) = UCase(UserCode) AndAlso Item(i).UserProfileCode = UserProfileCode Then
                    Item(i).SessionInReused = True
                    Return Item(i)
                End If
            Next
        End If
        For i = 1 To Count
            If Item(i) Is Nothing OrElse (Not Item(i).Active And Not UserStateCaching) Then Exit For
        Next
        If i > Count Then
            Count = i
            ReDim Preserve Item(Count)
        End If
        Item(i) = New csUserSessionItem
        Item(i).Index = i
        Item(i).UserCode = UserCode
        Item(i).UserProfileCode = UserProfileCode
        Return Item(i)
    End Function
End Class

''' <summary>
''' The pool of sub-connections (1 to Count).
''' </summary>
<Serializable()> Friend Class csAlriVikubConnectionPoolList
    Public Count As Integer
    Public Item() As csAlriVikubConnectionPoolItem

    ''' <summary>
    ''' The ID of the pool entry at this position (1 to Count); 0 when there is none.
    ''' </summary>
    Public Sub FindIDbyIndex(ByVal Index As Short, ByRef ID As Integer)
        ID = 0
        If Index < 1 Or Index > Count Then Exit Sub
        If Item(Index) Is Nothing Then Exit Sub
        ID = Item(Index).ID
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
''' The page controls of paged queries: register, look up and release a page handle. The pages
''' of a handle are spooled to files under the temporary folder (FileNameBase &amp; page &amp; "D.dat").
''' </summary>
Friend Module mdAlchemyPageControl

    Private ReadOnly _PageControl As New csQyertPageControl

    Private Function PageControlFind(ByVal Handle As String) As csQueryPageControlItem
        SyncLock _PageControl
            If _PageControl.Item Is Nothing Then Return Nothing
            For Each Item As csQueryPageControlItem In _PageControl.Item
                If Item IsNot Nothing AndAlso Item.Active AndAlso Item.Handle = Handle Then Return Item
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' A new page handle (a new one is made when Handle is empty) with the spool folder of its
    ''' pages.
    ''' </summary>
    Friend Function PageControlQueryRegister(ByVal Handle As String, ByVal PageSize As Integer, ByVal ManualClose As Boolean) As csQueryPageControlItem
        Dim Item As csQueryPageControlItem

        If Handle = "" Then Handle = Guid.NewGuid.ToString("N")
        If _PageControl.FolderMain = "" Then _PageControl.FolderMain = IO.Path.Combine(IO.Path.GetTempPath(), "AgoraQueryPages")
        Item = _PageControl.Add(PageSize, Handle, ManualClose)
        Item.FolderBase = IO.Path.Combine(_PageControl.FolderMain, Handle)
        IO.Directory.CreateDirectory(Item.FolderBase)
        Item.FileNameBase = IO.Path.Combine(Item.FolderBase, "P")
        Return Item
    End Function

    ''' <summary>
    ''' The state of a page handle: pages written so far, completed, aborted, the spool file base.
    ''' Returns False when the handle is not (or no longer) registered.
    ''' </summary>
    Friend Function PageControlQueryGetDetails(ByVal Handle As String, ByRef LastPageNo As Integer, ByRef Completed As Boolean, ByRef Aborted As Boolean, ByRef FileNameBase As String) As Boolean
        Dim Item As csQueryPageControlItem = PageControlFind(Handle)
        If Item Is Nothing Then Return False
        Item.LastActivity = Now
        LastPageNo = Item.PageCount
        Completed = Item.Completed
        Aborted = Item.Aborted
        FileNameBase = Item.FileNameBase
        Return True
    End Function

    ''' <summary>
    ''' Releases a page handle and deletes its spooled pages. Returns False when the handle is not
    ''' registered.
    ''' </summary>
    Friend Function PageControlQueryRelease(ByVal Handle As String) As Boolean
        Dim Item As csQueryPageControlItem = PageControlFind(Handle)
        If Item Is Nothing Then Return False
        Item.Active = False
        Try
            If IO.Directory.Exists(Item.FolderBase) Then IO.Directory.Delete(Item.FolderBase, True)
        Catch
        End Try
        Return True
    End Function

End Module

Partial Public Class csDtoQuery

    ''' <summary>
    ''' Hands a query DTO to the query engine (csAlchemyBase.AlchemyQueryTransfer) and returns the
    ''' engine's feedback; a list whose Item is Nothing means the query was taken.
    ''' </summary>
    Friend Function TransferQueryToAlchemy(ByRef pQueryItem As csDtoQueryItem, ByVal Validation As LS_QUERY_VALIDATION, ByVal TransferOnly As Boolean) As csDtoQueryFeedBackList
        Return Alchemy.AlchemyBase.AlchemyQueryTransfer(pQueryItem, Validation, TransferOnly)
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

Partial Friend Class csEngineBase

    ' TreeCustomFind's cursor is at its end.
    Private _TreeCustomEof As Boolean = True

    ''' <summary>
    ''' Opens a reader on the primary connection for SQL with ? parameters, the values in order.
    ''' </summary>
    Private Function TreeReaderOpen(ByVal SqlCommand As String, ByVal ParamArray Values() As Object) As IDataReader
        Dim Cmd As IDbCommand = curcon.Item(curcon.PrimaryIndex).db.IdbConnection.CreateCommand()
        sql_TableSchemaResolve(SqlCommand)
        Cmd.CommandText = SqlCommand
        For Each Value As Object In Values
            Dim Parm As IDbDataParameter = Cmd.CreateParameter()
            Parm.Value = If(Value, DBNull.Value)
            Cmd.Parameters.Add(Parm)
        Next
        Return Cmd.ExecuteReader()
    End Function

    ''' <summary>
    ''' Runs SQL with ? parameters on the primary connection; returns the rows it changed.
    ''' </summary>
    Private Function TreeExecute(ByVal SqlCommand As String, ByVal ParamArray Values() As Object) As Integer
        Return TreeAttrValueExecute(SqlCommand, Values)
    End Function

End Class
