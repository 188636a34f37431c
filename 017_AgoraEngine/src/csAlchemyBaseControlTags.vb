' The query engine's control tags, the SQL filters that resolve a buffer before it runs, the
' product's control-tag sections, its session states and include files, the pool of extra
' connections (LS_CONNECTION_POOL_OBJECT) and the changes a section makes to the product's
' definition (tables and fields added or inserted). Most Boolean members return False on success
' and True on failure, as the csAlchemyControlTags wrappers expect.
Partial Public Class csAlchemyBase

#Region "Control tags"

    ' True while a session state script runs: the tags it sets go to the session override buffer.
    Private _SessionStateMode As Boolean

    ''' <summary>
    ''' The value of a control tag (the lists searched as csAlchemyControlTags.Find searches them);
    ''' DefaultValue when there is none, with a warning when ShowWarning. FromBuffer: the code was
    ''' cut from a "{Tag...}" in a buffer and still ends in its closing brace.
    ''' </summary>
    Public Function AlchemyControlTagsFind(ByRef Code As Object, ByRef DefaultValue As Object, ByRef ShowWarning As Object, ByRef FromBuffer As Object) As Object
        Dim TagCode As String = CStr(Code)
        If CBool(FromBuffer) AndAlso TagCode.EndsWith("}") Then TagCode = Left(TagCode, Len(TagCode) - 1)
        If Not AlchemyProductCodeIndexCheck() AndAlso Not ControlTags.Find(TagCode) Then Return ControlTags.Value
        If CBool(ShowWarning) Then Engine.Debug.WarningWindow("AlchemyControlTagsFind", "Control tag not found " & TagCode & vbLf & AlchemyProductDescription())
        Return CStr(DefaultValue)
    End Function

    ''' <summary>
    ''' Replaces every "{TagCODE}" (or "{TagCODE::COLUMN}") in Buffer with the tag's value. A tag
    ''' that no list holds is replaced by "" with a warning (unless warnings are suppressed), and
    ''' the result is True.
    ''' </summary>
    Public Function AlchemyControlTagsResolveAll(ByRef Buffer As String) As Object
        Dim Index, CloseIndex As Integer
        Dim TagText, TagCode As String
        Dim Missing As Boolean

        If Buffer Is Nothing OrElse InStr(Buffer, "{Tag") = 0 Then Return False
        If AlchemyProductCodeIndexCheck("AlchemyControlTagsResolveAll") Then Return True
        Index = 1
        Do
            Index = InStr(Index, Buffer, "{Tag")
            If Index = 0 Then Exit Do
            CloseIndex = InStr(Index, Buffer, "}")
            If CloseIndex = 0 Then
                Engine.Debug.WarningWindow("AlchemyControlTagsResolveAll", "Invalid control tag format missing closing bracket" & vbLf & Buffer)
                Return True
            End If
            TagText = Mid(Buffer, Index, CloseIndex - Index + 1)
            TagCode = Mid(TagText, Len("{Tag") + 1, Len(TagText) - Len("{Tag}"))
            If ControlTags.Find(TagCode) Then
                Missing = True
                If Not curAlchemy.ControlTagsSuppressWarnings Then Engine.Debug.WarningWindow("AlchemyControlTagsResolveAll", "Control tag not found " & TagCode & vbLf & AlchemyProductDescription())
                Buffer = Left(Buffer, Index - 1) & Mid(Buffer, CloseIndex + 1)
            Else
                Dim Value As String = ControlTags.Value
                Buffer = Left(Buffer, Index - 1) & Value & Mid(Buffer, CloseIndex + 1)
                Index += Len(Value)
            End If
        Loop
        Return Missing
    End Function

    ''' <summary>
    ''' Runs a control-tag section on the current product: its include files are read in, then
    ''' each statement (statements are parted by lines holding GO) has its tags and SQL filters
    ''' resolved and runs on the product's connection, or on the pool's when one is set. Each
    ''' column of each row that a statement returns sets the control tag of the column's name (in
    ''' a session state script, the session override). True when a statement or a tag fails; the
    ''' other statements still run.
    ''' </summary>
    Public Function AlchemyControlTagsProductControlTagsSql(ByRef Buffer As Object) As Boolean
        Dim Section As String = CStr(Buffer)
        Dim Failed As Boolean
        Dim Connection As IDbConnection

        If AlchemyProductCodeIndexCheck("AlchemyControlTagsProductControlTagsSql") Then Return True
        If InStr(Section, LS_ALCHEMY_INCLUDE_FILE_TAG, CompareMethod.Text) <> 0 Then
            AlchemyProductIncludeFile(CStr(AlchemyProductIncludeFileDirectory(gProductCurrent)), AlchemyProductDescription(), Section)
        End If
        For Each Statement As String In System.Text.RegularExpressions.Regex.Split(Section, "^[ \t]*GO[ \t]*\r?$", System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim SQLcmd As String = Statement
            If CBool(AlchemyControlTagsResolveAll(SQLcmd)) Then Failed = True : Continue For
            AlchemySqlFilterSpecialTags(SQLcmd)
            AlchemySqlFilterExceptions(SQLcmd)
            AlchemySqlFilterPlatformTags(SQLcmd)
            AlchemySqlFilterAll(SQLcmd)
            If Trim(SQLcmd.Replace(vbCr, "").Replace(vbLf, "")) = "" Then Continue For
            Try
                If AlchemyConnectionPoolActive() Then
                    Connection = CType(AlchemyConnectionPoolObjectCurrent(-1, LS_CONNECTION_POOL_OBJECT.IS_ADO_NET_CONNECTION), IDbConnection)
                    AlchemyConnectionPoolAutoRelease()
                Else
                    Connection = EngineBase.curcon.Item(AlchemyConnectionIndex()).db.IdbConnection
                End If
                Using Cmd As IDbCommand = Connection.CreateCommand()
                    Cmd.CommandText = SQLcmd
                    Using Reader As IDataReader = Cmd.ExecuteReader()
                        While Reader.FieldCount > 0 AndAlso Reader.Read()
                            For c As Integer = 0 To Reader.FieldCount - 1
                                Dim Value As String = If(IsDBNull(Reader(c)), "", CStr(Reader(c)))
                                If _SessionStateMode Then
                                    ControlTags.SessionBufferAdd(Reader.GetName(c), Value)
                                Else
                                    ControlTags.Add(Reader.GetName(c), Value)
                                End If
                            Next
                        End While
                    End Using
                End Using
            Catch ex As Exception
                Failed = True
                Engine.Debug.WarningWindow("AlchemyControlTagsProductControlTagsSql", ex.Message & vbLf & SQLcmd)
            End Try
        Next
        Return Failed
    End Function

    ''' <summary>
    ''' Sets the product's session state: Buffer is a control-tag section whose tags become the
    ''' session overrides (each "CT" entry of the override buffer, code and value parted by a tab),
    ''' which control-tag lookups read before the product's own tags. True when the section fails.
    ''' </summary>
    Public Function AlchemyProductSessionStatesSet(ByRef Buffer As String) As Boolean
        Dim Failed As Boolean
        Dim OverrideItems As New List(Of LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_SESSION_OVERRIDE_ITEM_STRUCT)

        If AlchemyProductCodeIndexCheck("AlchemyProductSessionStatesSet") Then Return True
        With curAlchemyDef.Product(gProductCurrent).ControlTags.SessionOverride
            .ScriptBuffer = Buffer
            .OverrideBuffer = ""
            .Count = 0
        End With
        _SessionStateMode = True
        Try
            Failed = AlchemyControlTagsProductControlTagsSql(Buffer)
        Finally
            _SessionStateMode = False
        End Try
        With curAlchemyDef.Product(gProductCurrent).ControlTags.SessionOverride
            Engine.Script.Start(.OverrideBuffer)
            Do While Not Engine.Script.EOF
                Dim Entry As String = CStr(Engine.Script.Value)
                If Engine.Script.Code = "CT" And InStr(Entry, vbTab) > 1 Then
                    Dim Item As LE_ALCHEMY_DEF_PRODUCT_CONTROL_TAGS_SESSION_OVERRIDE_ITEM_STRUCT
                    Item.Code = UCase(Trim(Left(Entry, InStr(Entry, vbTab) - 1)))
                    Item.Value = Mid(Entry, InStr(Entry, vbTab) + 1)
                    OverrideItems.Add(Item)
                End If
                Engine.Script.MoveNext()
            Loop
            .Count = OverrideItems.Count
            .Max = OverrideItems.Count
            ReDim .Item(.Max)
            For i As Integer = 1 To OverrideItems.Count
                .Item(i) = OverrideItems(i - 1)
            Next
            .RefreshLastDone = Now
        End With
        Return Failed
    End Function

#End Region

#Region "SQL filters"

    ''' <summary>
    ''' The special tags: the engine's own ({UserVision}, {UserProfile}, {LangRefID}, {LangRefNo},
    ''' {LangKey=...}) and the current product's code and database ({ProductCode}, {Database}).
    ''' </summary>
    Public Function AlchemySqlFilterSpecialTags(ByRef Buffer As String) As Object
        If Buffer Is Nothing OrElse InStr(Buffer, "{") = 0 Then Return False
        EngineBase.sql_FilterControlTags(Buffer)
        If AlchemyConnectionIndex() <> 0 Then
            Buffer = Replace(Buffer, "{ProductCode}", AlchemyProductCode())
            Buffer = Replace(Buffer, "{Database}", EngineBase.curcon.Item(AlchemyConnectionIndex()).Database)
        End If
        Return False
    End Function

    ''' <summary>
    ''' The characters a value keeps in its one-line form (the engine's parameter strings), put
    ''' back: {Cm} a comma, {Qt} a double quote, {Cr} and {Lf} the line breaks.
    ''' </summary>
    Public Function AlchemySqlFilterExceptions(ByRef Buffer As String) As Object
        If Buffer Is Nothing OrElse InStr(Buffer, "{") = 0 Then Return False
        Buffer = Replace(Buffer, "{Cm}", ",")
        Buffer = Replace(Buffer, "{Qt}", """")
        Buffer = Replace(Buffer, "{Cr}", vbCr)
        Buffer = Replace(Buffer, "{Lf}", vbLf)
        Return False
    End Function

    ''' <summary>
    ''' The platform sections: "{NameStart}...{NameEnd}" stays (without its marks) where Name is
    ''' the platform of the product's connection (its engine name tag, such as MYSQL; Ms for the
    ''' Microsoft engines, Oracle for Oracle), and is dropped for any other platform.
    ''' </summary>
    Public Function AlchemySqlFilterPlatformTags(ByRef Buffer As String) As Object
        Dim ConIndex As Short = CShort(AlchemyConnectionIndex())
        Dim Own As String

        If Buffer Is Nothing OrElse InStr(Buffer, "Start}") = 0 Or ConIndex = 0 Then Return False
        EngineBase.sql_FilterMsOracleTags(Buffer, ConIndex)
        Own = EngineBase.ConnectGetEngineNameTag(ConIndex)
        Buffer = System.Text.RegularExpressions.Regex.Replace(Buffer, "\{([A-Za-z][\w-]*)Start\}(.*?)\{\1End\}",
            Function(m) CStr(xif(String.Equals(m.Groups(1).Value, Own, StringComparison.OrdinalIgnoreCase), m.Groups(2).Value, "")),
            System.Text.RegularExpressions.RegexOptions.Singleline)
        Return False
    End Function

    ''' <summary>
    ''' The engine's own SQL filter (its tags and the Ms/Oracle sections) for the product's
    ''' connection (the primary one when no product is current).
    ''' </summary>
    Public Function AlchemySqlFilterAll(ByRef SQLcmd As String) As Object
        Dim ConIndex As Short = CShort(AlchemyConnectionIndex())
        If ConIndex = 0 Then ConIndex = EngineBase.curcon.PrimaryIndex
        If ConIndex = 0 Or SQLcmd Is Nothing Then Return False
        SQLcmd = EngineBase.sql_Filter(SQLcmd, ConIndex)
        Return False
    End Function

#End Region

#Region "Include files and language conversions"

    ''' <summary>
    ''' Reads the files that "{IncludeFile} name" lines of Buffer name (relative to Directory)
    ''' into Buffer, as the engine reads a definition's include files. True when one was read.
    ''' </summary>
    Public Function AlchemyProductIncludeFile(ByRef Directory As String, ByRef ProductName As String, ByRef Buffer As String) As Boolean
        Return EngineBase.IncludeFileRead(Directory, ProductName, Buffer)
    End Function

    ''' <summary>
    ''' The folder of a product's files (its definition's folder, else its connection's), ending
    ''' in a separator; "" when there is none.
    ''' </summary>
    Public Function AlchemyProductIncludeFileDirectory(ByRef ProductNo As Object) As Object
        Dim p As Short = CShort(ProductNo)
        Dim Folder As String = ""
        If p < 1 Or p > curAlchemyDef.ProductCount Then Return ""
        Folder = curAlchemyDef.Product(p).Directory & ""
        If Folder = "" And AlchemyConnectionIndexOf(curAlchemyDef.Product(p).Code) <> 0 Then Folder = EngineBase.curcon.Item(AlchemyConnectionIndexOf(curAlchemyDef.Product(p).Code)).Directory & ""
        If Folder <> "" And Not Folder.EndsWith("\") And Not Folder.EndsWith(IO.Path.DirectorySeparatorChar) Then Folder &= IO.Path.DirectorySeparatorChar
        Return Folder
    End Function

    ''' <summary>
    ''' The number of the current product's language conversion of this code (ConvIndex); True
    ''' when it has none.
    ''' </summary>
    Public Function AlchemyConvFindIndex(ByRef Code As Object, ByRef ConvIndex As Object) As Object
        ConvIndex = 0S
        If AlchemyProductCodeIndexCheck() Then Return True
        With curAlchemyDef.Product(gProductCurrent).Conversions
            For i As Short = 1 To .Count
                If UCase(.Item(i).Code) = UCase(Trim(CStr(Code))) Then ConvIndex = i : Return False
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' A value in the user's language (the product's current language) as the database codes
    ''' it. A conversion holds, per language, the codes in one comma list in the same order; the
    ''' database holds the English ones (language 0) when the conversion is AlwaysInEnglish, else
    ''' those of the current language. True (Converted = Value) when the value is none of them.
    ''' </summary>
    Public Function AlchemyConvDatabaseCodeFromUserLocal(ByRef ConvIndex As Object, ByRef Value As Object, ByRef Converted As Object) As Boolean
        Return AlchemyConvDatabaseCode(CShort(ConvIndex), curAlchemyDef.Product(gProductCurrent).Conversions.LanguageIndex, CStr(Value), Converted)
    End Function

    ''' <summary>
    ''' An English value as the database codes it (see AlchemyConvDatabaseCodeFromUserLocal).
    ''' </summary>
    Public Function AlchemyConvDatabaseCodeEnglish(ByRef ConvIndex As Object, ByRef Value As Object, ByRef Converted As Object) As Boolean
        Return AlchemyConvDatabaseCode(CShort(ConvIndex), 0, CStr(Value), Converted)
    End Function

    Private Function AlchemyConvDatabaseCode(ByVal ConvIndex As Short, ByVal FromLanguage As Short, ByVal Value As String, ByRef Converted As Object) As Boolean
        Converted = Value
        If AlchemyProductCodeIndexCheck() Then Return True
        With curAlchemyDef.Product(gProductCurrent).Conversions
            If ConvIndex < 1 Or ConvIndex > .Count Then Return True
            With .Item(ConvIndex)
                Dim Database As Short = CShort(xif(.AlwaysInEnglish, 0S, curAlchemyDef.Product(gProductCurrent).Conversions.LanguageIndex))
                Dim FromList() As String = Split(.Combinations(FromLanguage) & "", ",")
                Dim ToList() As String = Split(.Combinations(Database) & "", ",")
                For i As Integer = 0 To UBound(FromList)
                    If UCase(Trim(FromList(i))) = UCase(Trim(Value)) And i <= UBound(ToList) Then
                        Converted = Trim(ToList(i))
                        Return False
                    End If
                Next
            End With
        End With
        Return True
    End Function

#End Region

#Region "Connection pool"

    ' The pool's current connection is released after its next use.
    Private _ConnectionPoolAutoRelease As Boolean

    ''' <summary>
    ''' The position in the pool of the connection of this ID (0 when there is none).
    ''' </summary>
    Private Function AlchemyConnectionPoolPosition(ByVal ConnectionID As Short) As Short
        If curSubConnectionPool Is Nothing Then Return 0
        For p As Short = 1 To CShort(curSubConnectionPool.Count)
            If curSubConnectionPool.Item(p).ID = ConnectionID Then Return p
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Opens another connection for the current product through the engine's connection
    ''' library and adds it to the pool: the product's connection where no connection string is
    ''' given, its provider and engine where none is given. Returns the new connection's ID (0,
    ''' with a warning, when it can't be opened).
    ''' </summary>
    Public Function AlchemyConnectionPoolAdd(ByVal Provider As String, ByVal ConnectionString As String, Optional ByRef Engine As csEngineConstants.LS_CONNECTION = Nothing, Optional ByRef TimeOut As Integer = Nothing) As Short
        Dim ConIndex As Short = CShort(AlchemyConnectionIndex())
        Dim Item As New csAlriVikubConnectionPoolItem
        Dim ID As Short = 0

        Try
            With Item.db
                If ConIndex <> 0 Then
                    .Clone(EngineBase.curcon.Item(ConIndex).db, False)
                    .ConnectionStringRaw = .ConnectionString
                    If Engine = csEngineConstants.LS_CONNECTION.IS_NONE Then Engine = EngineBase.curcon.Item(ConIndex).Engine
                End If
                .EngineType = Engine
                If Trim(ConnectionString) <> "" Then
                    EngineBase.ec.dbLib.sql_IdbConnectionStringComDeparse(Item.db, Provider, ConnectionString, Engine)
                ElseIf Provider <> "" Then
                    .Provider = Provider
                End If
                If TimeOut > 0 Then .TimeOut = TimeOut
            End With
            EngineBase.ec.dbLib.sql_IDbConnectionStringMaker(Item.db, Engine)
            EngineBase.ec.dbLib.sql_IDbConnectionOpen(Item.db)
        Catch ex As Exception
            Me.Engine.Debug.WarningWindow("AlchemyConnectionPoolAdd", ex.Message)
            Return 0
        End Try

        SyncLock curShareThreadLockObject
            If curSubConnectionPool Is Nothing Then curSubConnectionPool = New csAlriVikubConnectionPoolList
            With curSubConnectionPool
                For p As Integer = 1 To .Count
                    If .Item(p).ID > ID Then ID = .Item(p).ID
                Next
                ID += 1S
                .Count += 1
                ReDim Preserve .Item(.Count)
                Item.Active = True
                Item.ID = ID
                Item.Index = .Count
                Item.ThreadSessionID = curAlchemy.SessionID
                Item.ProductCode = AlchemyProductCode()
                Item.ParentConIndex = ConIndex
                If ConIndex <> 0 Then Item.ParentEngine = EngineBase.curcon.Item(ConIndex).Engine
                .Item(.Count) = Item
            End With
        End SyncLock
        Return ID
    End Function

    ''' <summary>
    ''' Closes the pool's connection of this ID and takes it out. True (with a warning) when the
    ''' pool holds no such ID.
    ''' </summary>
    Public Function AlchemyConnectionPoolDelete(ByVal ConnectionID As Short) As Boolean
        SyncLock curShareThreadLockObject
            Dim p As Short = AlchemyConnectionPoolPosition(ConnectionID)
            If p = 0 Then
                Engine.Debug.WarningWindow("AlchemyConnectionPoolDelete", "Connection pool ID not found " & ConnectionID)
                Return True
            End If
            Try
                curSubConnectionPool.Item(p).db.IdbConnection.Close()
            Catch
            End Try
            With curSubConnectionPool
                For i As Integer = p To .Count - 1
                    .Item(i) = .Item(i + 1)
                    .Item(i).Index = i
                Next
                .Count -= 1
                ReDim Preserve .Item(.Count)
            End With
            If _ConnectionPoolIndex = p Then
                _ConnectionPoolIndex = 0
            ElseIf _ConnectionPoolIndex > p Then
                _ConnectionPoolIndex -= 1S
            End If
        End SyncLock
        Return False
    End Function

    ''' <summary>
    ''' Makes the pool's connection of this ID the one the current product's SQL runs on; with
    ''' AutoRelease it is let go again after its next use. True when the pool holds no such ID.
    ''' </summary>
    Public Function AlchemyConnectionPoolIndexSet(ByVal ConnectionID As Short, Optional ByRef AutoRelease As Boolean = Nothing) As Boolean
        Dim p As Short = AlchemyConnectionPoolPosition(ConnectionID)
        If p = 0 Then
            Engine.Debug.WarningWindow("AlchemyConnectionPoolIndexSet", "Connection pool ID not found " & ConnectionID)
            Return True
        End If
        _ConnectionPoolIndex = p
        _ConnectionPoolAutoRelease = AutoRelease
        Return False
    End Function

    ''' <summary>
    ''' Lets the pool's current connection go after a use, when it was set with AutoRelease.
    ''' </summary>
    Public Function AlchemyConnectionPoolAutoRelease() As Object
        If _ConnectionPoolAutoRelease Then _ConnectionPoolIndex = 0
        Return Nothing
    End Function

    ''' <summary>
    ''' The current product's SQL runs on its own connection again (the pool's connections stay
    ''' open).
    ''' </summary>
    Public Function AlchemyConnectionPoolOff() As Object
        _ConnectionPoolIndex = 0
        _ConnectionPoolAutoRelease = False
        Return Nothing
    End Function

    ''' <summary>
    ''' The ID of the pool's current connection (0 when none is set).
    ''' </summary>
    Public Function AlchemyConnectionPoolActiveID(Optional ByRef p1 As Object = Nothing) As Short
        If Not AlchemyConnectionPoolActive() Then Return 0
        Return curSubConnectionPool.Item(_ConnectionPoolIndex).ID
    End Function

    ''' <summary>
    ''' The connection details of the pool's connection of this ID; an ID of 0 or less gives the
    ''' current one (the product's own connection when none is set). Throws when the pool holds no
    ''' such ID.
    ''' </summary>
    Public Function AlchemyConnectionPoolGetDetails(Optional ByVal ConnectionID As Short = Nothing) As Object
        Dim p As Short
        If ConnectionID <= 0 Then
            If AlchemyConnectionPoolActive() Then Return curSubConnectionPool.Item(_ConnectionPoolIndex).db
            If AlchemyConnectionIndex() = 0 Then Throw New InvalidOperationException("No product is current")
            Return EngineBase.curcon.Item(AlchemyConnectionIndex()).db
        End If
        p = AlchemyConnectionPoolPosition(ConnectionID)
        If p = 0 Then Throw New ArgumentException("Connection pool ID not found " & ConnectionID)
        Return curSubConnectionPool.Item(p).db
    End Function

    ''' <summary>
    ''' The ADO.NET connection or command (ObjectType) of the pool's connection of this ID (-1:
    ''' the current one).
    ''' </summary>
    Public Function AlchemyConnectionPoolObjectCurrent(ByRef ConnectionID As Object, ByRef ObjectType As Object) As Object
        Dim Details As csConnectionDetails = CType(AlchemyConnectionPoolGetDetails(CShort(ConnectionID)), csConnectionDetails)
        If CType(ObjectType, LS_CONNECTION_POOL_OBJECT) = LS_CONNECTION_POOL_OBJECT.IS_ADO_NET_COMMAND Then Return Details.IdbCommand
        Return Details.IdbConnection
    End Function

    ''' <summary>
    ''' The connection string of the pool's current connection; DefaultValue when none is set.
    ''' </summary>
    Public Function AlchemyConnectionPoolActiveConnectionString(ByRef DefaultValue As Object) As Object
        If Not AlchemyConnectionPoolActive() Then Return DefaultValue
        Return curSubConnectionPool.Item(_ConnectionPoolIndex).db.ConnectionString
    End Function

    ''' <summary>
    ''' The database engine of the pool's current connection; DefaultValue when none is set.
    ''' </summary>
    Public Function AlchemyConnectionPoolActiveEngine(ByRef DefaultValue As Object) As Object
        If Not AlchemyConnectionPoolActive() Then Return DefaultValue
        Return curSubConnectionPool.Item(_ConnectionPoolIndex).db.EngineType
    End Function

#End Region

#Region "Product changes"

    ' The tables and the field inserts of the change that ModifyTableStart began, applied by
    ' ModifyTableExecute.
    Private ReadOnly _ModifyTables As New List(Of LE_ALCHEMY_TABLE_ITEM_STRUCT)
    Private ReadOnly _ModifyInserts As New List(Of Tuple(Of String, String, LE_ALCHEMY_FIELD_ITEM_STRUCT))

    ''' <summary>
    ''' Begins a change of the current product's definition.
    ''' </summary>
    Public Function AlchemyProductModifyTableStart() As Object
        _ModifyTables.Clear()
        _ModifyInserts.Clear()
        curAlchemy.Modify.TableBufferAdd = ""
        curAlchemy.Modify.TableInternalCodeLast = ""
        curAlchemy.Modify.TableHierarchyInsertAtCode = ""
        curAlchemy.Modify.TableHierarchyInsertAtIndex = 0
        Return Nothing
    End Function

    ''' <summary>
    ''' The table of the product's tree after which tables are added (its code).
    ''' </summary>
    Public Function AlchemyProductModifyTableHierachyInsertAtSet(ByRef Value As String) As Object
        curAlchemy.Modify.TableHierarchyInsertAtCode = UCase(Trim(Value))
        curAlchemy.Modify.TableHierarchyInsertAtIndex = AlchemyTableNo(Value)
        Return Nothing
    End Function

    Private Function AlchemyProductModifyTableIndex(ByVal InternalCode As String) As Integer
        For i As Integer = 0 To _ModifyTables.Count - 1
            If _ModifyTables(i).InternalCode = UCase(Trim(InternalCode)) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Adds a table (over an SQL table of the product's database) to the change. Returns "" when
    ''' taken, else why not.
    ''' </summary>
    Public Function AlchemyProductModifyTableAdd(ByRef InternalCode As Object, ByRef UserCode As Object, ByRef TableName As Object, ByRef Description As Object, ByRef FilterGroup As Object, ByRef WhereClauseRoot As Object, ByRef WhereClause As Object, ByRef JoinClause As Object, ByRef OrderByClause As Object, ByRef ControlTagSection As Object, ByRef AllowForNulls As Object, ByRef Level As Object, ByRef p13 As Object, ByRef p14 As Object, ByRef p15 As Object) As String
        Dim Table As New LE_ALCHEMY_TABLE_ITEM_STRUCT
        Table.InternalCode = UCase(Trim(CStr(InternalCode)))
        If AlchemyProductCodeIndexCheck() Then Return "No product is current"
        If Table.InternalCode = "" Then Return "The table's internal code is blank"
        If Trim(CStr(TableName)) = "" Then Return "The table's SQL name is blank (" & Table.InternalCode & ")"
        If AlchemyTableNo(Table.InternalCode) <> 0 Or AlchemyProductModifyTableIndex(Table.InternalCode) >= 0 Then Return "Table " & Table.InternalCode & " already exists"
        Table.UserCode = CStr(xif(Trim(CStr(UserCode)) = "", Table.InternalCode, UCase(Trim(CStr(UserCode)))))
        Table.SqlTableName = Trim(CStr(TableName))
        Table.Description = CStr(xif(CStr(Description) = "", Table.SqlTableName, CStr(Description)))
        Table.FilterGroup = CStr(FilterGroup)
        Table.SqlBase = CStr(WhereClauseRoot)
        Table.SqlAdditional = CStr(WhereClause)
        Table.SqlJoin = CStr(JoinClause)
        Table.SqlOrderBy = CStr(OrderByClause)
        Table.SqlControlTags = CStr(ControlTagSection)
        Table.SqlControlTagsRequiresExecute = Table.SqlControlTags <> ""
        Table.AllowForNulls = CShort(Val(AllowForNulls))
        Table.LevelOverride = CShort(Val(Level))
        ReDim Table.Item(0)
        _ModifyTables.Add(Table)
        curAlchemy.Modify.TableInternalCodeLast = Table.InternalCode
        Return ""
    End Function

    ''' <summary>
    ''' A field of a change from the arguments that the DefinitionModifyTableField* wrappers pass.
    ''' </summary>
    Private Function AlchemyProductModifyField(ByVal InternalCode As Object, ByVal FieldName As Object, ByVal Description As Object, ByVal VbTypeKeyWord As Object, ByVal SQLType As Object, ByVal Length As Object, ByVal SelectRange As Object, ByVal IsMandatory As Object, ByVal Lookup As Object, ByVal JoinClause As Object, ByVal ConvAndCheck As Object) As LE_ALCHEMY_FIELD_ITEM_STRUCT
        Dim Field As New LE_ALCHEMY_FIELD_ITEM_STRUCT
        Field.Code = UCase(Trim(CStr(InternalCode)))
        Field.SQLref = Trim(CStr(FieldName))
        Field.Description = CStr(xif(CStr(Description) = "", Field.SQLref, CStr(Description)))
        Select Case LCase(Trim(CStr(VbTypeKeyWord)))
            Case "string" : Field.DataType = LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
            Case "integer" : Field.DataType = LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER
            Case "long" : Field.DataType = LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
            Case "single" : Field.DataType = LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE
            Case "double" : Field.DataType = LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
            Case "currency", "decimal" : Field.DataType = LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY
            Case "date" : Field.DataType = LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
            Case Else : Field.DataType = AlchemyVarTypeOfSqlType(LCase(Trim(CStr(SQLType))))
        End Select
        Field.MaxLength = CShort(Math.Min(Val(Length), Short.MaxValue))
        Select Case LCase(Trim(CStr(SelectRange)))
            Case "single" : Field.FilterRange = LS_ALCHEMY_FIELD_RANGE.IS_SINGLE
            Case "denied", "none" : Field.FilterRange = LS_ALCHEMY_FIELD_RANGE.IS_DENIED
            Case Else : Field.FilterRange = LS_ALCHEMY_FIELD_RANGE.IS_RANGE
        End Select
        Field.Manditory = CShort(xif(UCase(Left(Trim(CStr(IsMandatory)), 1)) = "Y", 1S, 0S))
        Field.Lookup = CStr(Lookup)
        Field.SqlJoin = CStr(JoinClause)
        Field.ConvAndCheck = CStr(ConvAndCheck)
        Return Field
    End Function

    ''' <summary>
    ''' Adds a field to the table last added to the change. Returns "" when taken, else why not.
    ''' </summary>
    Public Function AlchemyProductModifyTableFieldAdd(ByRef InternalCode As Object, ByRef FieldName As Object, ByRef Description As Object, ByRef VbTypeKeyWord As Object, ByRef SQLType As Object, ByRef Length As Object, ByRef SelectRange As Object, ByRef IsMandatory As Object, ByRef Filter As Object, ByRef Lookup As Object, ByRef JoinClause As Object, ByRef ConvAndCheck As Object, ByRef ExtendedDescr As Object, ByRef p14 As Object, ByRef p15 As Object, ByRef p16 As Object, ByRef p17 As Object) As String
        Dim t As Integer = AlchemyProductModifyTableIndex(curAlchemy.Modify.TableInternalCodeLast)
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT = AlchemyProductModifyField(InternalCode, FieldName, Description, VbTypeKeyWord, SQLType, Length, SelectRange, IsMandatory, Lookup, JoinClause, ConvAndCheck)
        If t < 0 Then Return "No table was added to the change for field " & Field.Code
        If Field.Code = "" Or Field.SQLref = "" Then Return "The field's internal code or SQL name is blank"
        Dim Table As LE_ALCHEMY_TABLE_ITEM_STRUCT = _ModifyTables(t)
        For f As Integer = 1 To Table.ItemCount
            If Table.Item(f).Code = Field.Code Then Return "Field " & Field.Code & " already exists in table " & Table.InternalCode
        Next
        Table.ItemCount += 1S
        ReDim Preserve Table.Item(Table.ItemCount)
        Table.Item(Table.ItemCount) = Field
        _ModifyTables(t) = Table
        Return ""
    End Function

    ''' <summary>
    ''' Adds to the change a field to insert into a table of the product before one of its fields
    ''' (at its end when InsertBefore is blank). Returns "" when taken, else why not.
    ''' </summary>
    Public Function AlchemyProductModifyTableFieldInsert(ByRef TableInternalCode As Object, ByRef InsertBefore As Object, ByRef InternalCode As Object, ByRef FieldName As Object, ByRef Description As Object, ByRef VbTypeKeyWord As Object, ByRef SQLType As Object, ByRef Length As Object, ByRef SelectRange As Object, ByRef IsMandatory As Object, ByRef Filter As Object, ByRef Lookup As Object, ByRef JoinClause As Object, ByRef ConvAndCheck As Object, ByRef ExtendedDescr As Object, ByRef p16 As Object, ByRef p17 As Object, ByRef p18 As Object, ByRef p19 As Object) As String
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT = AlchemyProductModifyField(InternalCode, FieldName, Description, VbTypeKeyWord, SQLType, Length, SelectRange, IsMandatory, Lookup, JoinClause, ConvAndCheck)
        Dim t As Short = AlchemyTableNo(CStr(TableInternalCode))
        If t = 0 Then Return "Table " & CStr(TableInternalCode) & " not found"
        If Field.Code = "" Or Field.SQLref = "" Then Return "The field's internal code or SQL name is blank"
        With curAlchemyDef.Product(gProductCurrent).Table(t)
            For f As Integer = 1 To .ItemCount
                If .Item(f).Code = Field.Code Then Return "Field " & Field.Code & " already exists in table " & .InternalCode
            Next
            Dim Before As String = UCase(Trim(CStr(InsertBefore)))
            If Before <> "" AndAlso Not .Item.Skip(1).Take(.ItemCount).Any(Function(i) i.Code = Before) Then Return "Field " & Before & " not found in table " & .InternalCode
        End With
        _ModifyInserts.Add(Tuple.Create(UCase(Trim(CStr(TableInternalCode))), UCase(Trim(CStr(InsertBefore))), Field))
        Return ""
    End Function

    ''' <summary>
    ''' Places a table of the product (or of the change) in the product's table tree: its
    ''' description and filter group where given, its level raised by AdjustLevelUp. True when
    ''' there is no such table.
    ''' </summary>
    Public Function AlchemyProductModifyTableTreeAdd(ByRef TableInternalCode As String, ByRef Description As String, ByRef FilterGroup As String, Optional ByRef AdjustLevelUp As Short = Nothing) As Boolean
        Dim t As Short = AlchemyTableNo(TableInternalCode)
        Dim m As Integer = AlchemyProductModifyTableIndex(TableInternalCode)
        Dim Table As LE_ALCHEMY_TABLE_ITEM_STRUCT
        If m >= 0 Then
            Table = _ModifyTables(m)
        ElseIf t <> 0 Then
            Table = curAlchemyDef.Product(gProductCurrent).Table(t)
        Else
            Engine.Debug.WarningWindow("AlchemyProductModifyTableTreeAdd", "Table not found " & TableInternalCode)
            Return True
        End If
        If Description <> "" Then Table.Description = Description
        If FilterGroup <> "" Then Table.FilterGroup = FilterGroup
        Table.LevelOverride -= AdjustLevelUp
        If m >= 0 Then _ModifyTables(m) = Table Else curAlchemyDef.Product(gProductCurrent).Table(t) = Table
        With curAlchemyDef.Product(gProductCurrent).TreeHierarchy
            .Count += 1S
            .InsertPosition = curAlchemy.Modify.TableHierarchyInsertAtIndex
        End With
        Return False
    End Function

    ''' <summary>
    ''' Applies the change to the product's definition: its tables (after the table set by
    ''' ModifyTableHierachyInsertAtSet, else at the end) and field inserts. Each table and field
    ''' must be in the product's database catalogue, unless NoFieldPresentMode. True (nothing
    ''' applied, with a warning) when one is not.
    ''' </summary>
    Public Function AlchemyProductModifyTableExecute(Optional ByRef NoFieldPresentMode As Boolean = Nothing) As Boolean
        Dim Columns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim Missing As New List(Of String)

        If AlchemyProductCodeIndexCheck("AlchemyProductModifyTableExecute") Then Return True
        If Not NoFieldPresentMode Then
            Try
                With EngineBase.curcon.Item(AlchemyConnectionIndex())
                    Using Cmd As IDbCommand = .db.IdbConnection.CreateCommand()
                        Cmd.CommandText = "SELECT TABLE_NAME, COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = ?"
                        Dim Parm As IDbDataParameter = Cmd.CreateParameter()
                        Parm.Value = .Database
                        Cmd.Parameters.Add(Parm)
                        Using Reader As IDataReader = Cmd.ExecuteReader()
                            While Reader.Read()
                                Columns.Add(CStr(Reader(0)) & "." & CStr(Reader(1)))
                            End While
                        End Using
                    End Using
                End With
            Catch ex As Exception
                Engine.Debug.WarningWindow("AlchemyProductModifyTableExecute", ex.Message)
                Return True
            End Try
            For Each Table In _ModifyTables
                For f As Integer = 1 To Table.ItemCount
                    If Not Columns.Contains(Table.SqlTableName & "." & Table.Item(f).SQLref) Then Missing.Add(Table.SqlTableName & "." & Table.Item(f).SQLref)
                Next
            Next
            For Each Insert In _ModifyInserts
                Dim SqlTable As String = curAlchemyDef.Product(gProductCurrent).Table(AlchemyTableNo(Insert.Item1)).SqlTableName
                If Not Columns.Contains(SqlTable & "." & Insert.Item3.SQLref) Then Missing.Add(SqlTable & "." & Insert.Item3.SQLref)
            Next
            If Missing.Count > 0 Then
                Engine.Debug.WarningWindow("AlchemyProductModifyTableExecute", "Not in the database of " & AlchemyProductDescription() & ": " & String.Join(", ", Missing))
                Return True
            End If
        End If

        SyncLock curShareThreadLockObject
            With curAlchemyDef.Product(gProductCurrent)
                Dim Tables As New List(Of LE_ALCHEMY_TABLE_ITEM_STRUCT)(.Table.Skip(1).Take(.TableCount))
                Dim At As Integer = CInt(xif(curAlchemy.Modify.TableHierarchyInsertAtIndex > 0 And curAlchemy.Modify.TableHierarchyInsertAtIndex <= Tables.Count, curAlchemy.Modify.TableHierarchyInsertAtIndex, Tables.Count))
                Tables.InsertRange(At, _ModifyTables)
                For Each Insert In _ModifyInserts
                    Dim t As Integer = Tables.FindIndex(Function(x) x.InternalCode = Insert.Item1)
                    Dim Table As LE_ALCHEMY_TABLE_ITEM_STRUCT = Tables(t)
                    Dim Fields As New List(Of LE_ALCHEMY_FIELD_ITEM_STRUCT)(Table.Item.Skip(1).Take(Table.ItemCount))
                    Dim Before As Integer = Fields.FindIndex(Function(x) x.Code = Insert.Item2)
                    Fields.Insert(CInt(xif(Before < 0, Fields.Count, Before)), Insert.Item3)
                    Table.ItemCount = CShort(Fields.Count)
                    Table.Item = New LE_ALCHEMY_FIELD_ITEM_STRUCT() {New LE_ALCHEMY_FIELD_ITEM_STRUCT}.Concat(Fields).ToArray()
                    Tables(t) = Table
                Next
                If .TableCurrent > At Then .TableCurrent += CShort(_ModifyTables.Count)
                .TableCount = CShort(Tables.Count)
                .Table = New LE_ALCHEMY_TABLE_ITEM_STRUCT() {New LE_ALCHEMY_TABLE_ITEM_STRUCT}.Concat(Tables).ToArray()
                .TableCategoriesDone = False
            End With
        End SyncLock
        For Each Table In _ModifyTables
            curAlchemy.Modify.TableIntCodeHistory &= vbTab & Table.InternalCode
        Next
        For Each Insert In _ModifyInserts
            curAlchemy.Modify.TableFieldIntCodeHistory &= vbTab & Insert.Item1 & "." & Insert.Item3.Code
        Next
        _ModifyTables.Clear()
        _ModifyInserts.Clear()
        Return False
    End Function

    ''' <summary>
    ''' Brings the session's query in line with the changed definition: the current query's
    ''' filters and outputs (which hold table and field numbers) are cleared and the change
    ''' begun anew; the product and its current table stay.
    ''' </summary>
    Public Function AlchemyProductModifyReSync() As Object
        Dim Product As Short = gProductCurrent
        AlchemyClear(False, True, True)
        AlchemyProductModifyTableStart()
        If Product >= 1 And Product <= curAlchemyDef.ProductCount Then
            With curAlchemyDef.Product(Product)
                If .TableCurrent > .TableCount Then .TableCurrent = 0
                curAlchemy.Display.TableCode = CStr(xif(.TableCurrent > 0, .Table(.TableCurrent).InternalCode, ""))
            End With
        End If
        Return Nothing
    End Function

#End Region

End Class
