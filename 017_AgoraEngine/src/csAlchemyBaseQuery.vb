' The query engine's core: the product definitions, the current query (product, table,
' outputs and filters in curAlchemy), its SQL and its execution on the product's connection.
Partial Public Class csAlchemyBase

    ' The open result of the last Execute, read one row at a time into the output values.
    Private _ExecuteCommand As IDbCommand
    Private _ExecuteReader As IDataReader
    Private _ExecuteEof As Boolean = True
    Private _ExecuteRows As Integer
    ' Why the last product definition could not be read.
    Friend AlchemyProductLoadError As String = ""

    Private ReadOnly Property EngineBase() As csEngineBase
        Get
            Return Engine.EngineBase
        End Get
    End Property

#Region "Products"

    ''' <summary>
    ''' The connection of the current product (0 when there is none).
    ''' </summary>
    Public Function AlchemyConnectionIndex() As Integer
        If gProductCurrent < 1 Or gProductCurrent > curAlchemyDef.ProductCount Then Return 0
        Return AlchemyConnectionIndexOf(curAlchemyDef.Product(gProductCurrent).Code)
    End Function

    Private Function AlchemyConnectionIndexOf(ByVal ProductCode As String) As Short
        Dim c As Short
        With EngineBase.curcon
            For c = 1 To .Count
                If UCase(Trim(.Item(c).ProductCode)) = UCase(Trim(ProductCode)) And .Item(c).SubConnection.Id = 0 Then Return c
            Next
        End With
        Return 0
    End Function

    ''' <summary>
    ''' A product's flag (LS_CONNECTION_FLAGS) as its connection gives it (ProFlags), which its
    ''' definition takes when it is read; False for a code that is no connection's product.
    ''' </summary>
    Friend Function AlchemyConnectionFlag(ByVal ProductCode As String, ByVal Category As csEngineConstants.LS_CONNECTION_FLAGS) As Boolean
        Dim c As Short = AlchemyConnectionIndexOf(ProductCode)
        If c = 0 OrElse EngineBase.curcon.Item(c).ProductFlags Is Nothing Then Return False
        Return EngineBase.curcon.Item(c).ProductFlags(Category)
    End Function

    ''' <summary>
    ''' Makes the product current, loading its definition on first use. Returns True when the
    ''' code is no connection's product or its definition can't be read.
    ''' </summary>
    Public Function AlchemyProductFind(ByVal ProductCode As String, Optional ByVal Silent As Boolean = False) As Boolean
        Dim p As Short

        SyncLock curShareThreadLockObject
            For p = 1 To curAlchemyDef.ProductCount
                If UCase(curAlchemyDef.Product(p).Code) = UCase(Trim(ProductCode)) Then
                    gProductCurrent = p
                    Return False
                End If
            Next
            AlchemyProductLoadError = ""
            If AlchemyConnectionIndexOf(ProductCode) = 0 Then Return True
            ' The first product asked for reads with it every product of the user sessions' lists (the
            ' enabled ones that are no extension), in connection order as the logon builds those lists,
            ' so that gProductCurrent indexes both alike.
            Dim First As Boolean = curAlchemyDef.ProductCount = 0
            For c As Short = 1 To EngineBase.curcon.Count
                If c = AlchemyConnectionIndexOf(ProductCode) Then
                    If AlchemyProductLoad(c) Then Return True
                    gProductCurrent = curAlchemyDef.ProductCount
                ElseIf First And EngineBase.curcon.Item(c).Enabled And Not EngineBase.curcon.Item(c).Extension.Active And EngineBase.curcon.Item(c).SubConnection.Id = 0 Then
                    AlchemyProductLoad(c)
                End If
            Next
        End SyncLock
        Return False
    End Function

    ''' <summary>
    ''' Reads a product's definition from its database's catalogue (information_schema): each
    ''' table of the connection's database is a table of the product, each column a field, with
    ''' its type and length, filtered by range; a table whose comment names the product after
    ''' "SuperTable" is its super table. Returns True on failure.
    ''' </summary>
    Private Function AlchemyProductLoad(ByVal ConIndex As Short) As Boolean
        Dim Item As New LE_ALCHEMY_DEF_PRODUCT_ITEM_STRUCT
        Dim Tables As New List(Of LE_ALCHEMY_TABLE_ITEM_STRUCT)
        Dim Fields As New List(Of LE_ALCHEMY_FIELD_ITEM_STRUCT)
        Dim Table As LE_ALCHEMY_TABLE_ITEM_STRUCT = Nothing
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        Dim TableName As String

        Try
            With EngineBase.curcon.Item(ConIndex)
                If .db.IdbConnection Is Nothing Then
                    AlchemyProductLoadError = "The connection is not open"
                    Return True
                End If
                Item.Initialize()
                ' The product's flags (LS_CONNECTION_FLAGS) are those of its connection (ProFlags).
                If .ProductFlags IsNot Nothing Then Item.Connection.Flags = CType(.ProductFlags.Clone(), Boolean())
                Item.Code = Trim(.ProductCode)
                Item.DisplayCode = Item.Code
                Item.DisplayCodeNoSub = Item.Code
                Item.Description = .ProductDesc
                Item.Version = .Version
                Item.Enabled = .Enabled
                Item.Visible = .Visible
                Item.MaxTreeLevel = 3
                Item.ThreadLock = New Object

                Using Cmd As IDbCommand = .db.IdbConnection.CreateCommand()
                    Cmd.CommandText = "SELECT TABLE_NAME, COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = ? ORDER BY TABLE_NAME, ORDINAL_POSITION"
                    Dim Parm As IDbDataParameter = Cmd.CreateParameter()
                    Parm.Value = .Database
                    Cmd.Parameters.Add(Parm)
                    Using Reader As IDataReader = Cmd.ExecuteReader()
                        TableName = ""
                        While Reader.Read()
                            If CStr(Reader(0)) <> TableName Then
                                If TableName <> "" Then AlchemyProductLoadTableAdd(Tables, Table, Fields)
                                TableName = CStr(Reader(0))
                                Table = New LE_ALCHEMY_TABLE_ITEM_STRUCT
                                Table.InternalCode = UCase(TableName)
                                Table.UserCode = Table.InternalCode
                                Table.Description = TableName
                                Table.SqlTableName = TableName
                                Fields.Clear()
                            End If
                            Field = New LE_ALCHEMY_FIELD_ITEM_STRUCT
                            Field.Code = UCase(CStr(Reader(1)))
                            Field.Description = CStr(Reader(1))
                            Field.SQLref = CStr(Reader(1))
                            Field.FilterRange = LS_ALCHEMY_FIELD_RANGE.IS_RANGE
                            Field.DataType = AlchemyVarTypeOfSqlType(LCase(CStr(Reader(2))))
                            If Not IsDBNull(Reader(3)) Then Field.MaxLength = CShort(Math.Min(CLng(Reader(3)), Short.MaxValue))
                            If Field.MaxLength = 0 And Not IsDBNull(Reader(4)) Then Field.MaxLength = CShort(Math.Min(CLng(Reader(4)) + 2, Short.MaxValue))
                            If Not IsDBNull(Reader(5)) Then Field.DecimalPlaces = CShort(Reader(5))
                            Fields.Add(Field)
                        End While
                        If TableName <> "" Then AlchemyProductLoadTableAdd(Tables, Table, Fields)
                    End Using
                End Using
                ' The product's super table: the table whose catalogue comment is "SuperTable"
                ' followed by the codes of the products it is the super table of.
                Using Cmd As IDbCommand = .db.IdbConnection.CreateCommand()
                    Cmd.CommandText = "SELECT TABLE_NAME, TABLE_COMMENT FROM information_schema.TABLES WHERE TABLE_SCHEMA = ? AND TABLE_COMMENT LIKE 'SuperTable %'"
                    Dim Parm As IDbDataParameter = Cmd.CreateParameter()
                    Parm.Value = .Database
                    Cmd.Parameters.Add(Parm)
                    Using Reader As IDataReader = Cmd.ExecuteReader()
                        While Reader.Read()
                            If Array.IndexOf(Split(UCase(CStr(Reader(1)))), UCase(Item.Code)) > 0 Then Item.SuperTable.TableNo = CShort(Tables.FindIndex(Function(x) x.SqlTableName = CStr(Reader(0))) + 1)
                        End While
                    End Using
                End Using
                Item.SuperTable.Present = Item.SuperTable.TableNo > 0
            End With

            Item.TableCount = CShort(Tables.Count)
            ReDim Item.Table(Item.TableCount)
            For t As Integer = 1 To Tables.Count
                Item.Table(t) = Tables(t - 1)
            Next
            AlchemyProductLoadDictionary(ConIndex, Item)
            curAlchemyDef.ProductCount += 1S
            ReDim Preserve curAlchemyDef.Product(curAlchemyDef.ProductCount)
            curAlchemyDef.Product(curAlchemyDef.ProductCount) = Item
            curAlchemyDef.ProductInitialized = True
            Return False
        Catch ex As Exception
            AlchemyProductLoadError = ex.Message
            EngineBase.LogMessage("AlchemyProductLoad", "Product=" & EngineBase.curcon.Item(ConIndex).ProductCode & " Error=" & ex.Message)
            Return True
        End Try
    End Function

    Private Sub AlchemyProductLoadTableAdd(ByVal Tables As List(Of LE_ALCHEMY_TABLE_ITEM_STRUCT), ByVal Table As LE_ALCHEMY_TABLE_ITEM_STRUCT, ByVal Fields As List(Of LE_ALCHEMY_FIELD_ITEM_STRUCT))
        Table.ItemCount = CShort(Fields.Count)
        ReDim Table.Item(Table.ItemCount)
        For f As Integer = 1 To Fields.Count
            Table.Item(f) = Fields(f - 1)
        Next
        Tables.Add(Table)
    End Sub

    Private Shared Function AlchemyVarTypeOfSqlType(ByVal SqlType As String) As LS_ALCHEMY_FIELD_VARTYPE
        Select Case SqlType
            Case "tinyint", "smallint", "mediumint", "int", "integer", "bigint", "bit"
                Return LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
            Case "decimal", "numeric", "money"
                Return LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY
            Case "float", "double", "real", "double precision"
                Return LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
            Case "date"
                Return LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
            Case "datetime", "timestamp"
                Return LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME
            Case "time"
                Return LS_ALCHEMY_FIELD_VARTYPE.IS_TIME
            Case Else
                Return LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
        End Select
    End Function

    Public Function AlchemyProductCode() As String
        If gProductCurrent < 1 Or gProductCurrent > curAlchemyDef.ProductCount Then Return ""
        Return curAlchemyDef.Product(gProductCurrent).Code
    End Function

    Public Function AlchemyProductDescription() As String
        If gProductCurrent < 1 Or gProductCurrent > curAlchemyDef.ProductCount Then Return ""
        Return curAlchemyDef.Product(gProductCurrent).Description
    End Function

    ''' <summary>
    ''' The database engine of the current product's connection (IS_NONE when no product is current).
    ''' </summary>
    Public Function AlchemyConnectionEngine() As csEngineConstants.LS_CONNECTION
        Dim ConIndex As Integer = AlchemyConnectionIndex()
        If ConIndex = 0 Then Return csEngineConstants.LS_CONNECTION.IS_NONE
        Return EngineBase.curcon.Item(ConIndex).Engine
    End Function

    ''' <summary>
    ''' True when the current product runs as the Lite version: the demo mode that the serial check
    ''' leaves for its connection.
    ''' </summary>
    Public Function AlchemyProductIsDemoMode() As Boolean
        Dim ConIndex As Integer = AlchemyConnectionIndex()
        If ConIndex = 0 Then Return False
        Return EngineBase.ConnectSerialListDemoMode(CShort(ConIndex))
    End Function

#End Region

#Region "Tables and fields"

    ''' <summary>
    ''' The number of the table in the current product (0 when there is none).
    ''' </summary>
    Public Function AlchemyTableNo(ByVal TableInternalCode As String) As Short
        Dim t As Short
        If gProductCurrent < 1 Then Return 0
        With curAlchemyDef.Product(gProductCurrent)
            For t = 1 To .TableCount
                If UCase(.Table(t).InternalCode) = UCase(Trim(TableInternalCode)) Then Return t
            Next
        End With
        Return 0
    End Function

    ''' <summary>
    ''' Makes the table current. Returns True when the current product has no such table.
    ''' </summary>
    Public Function AlchemyTableFind(ByVal TableInternalCode As String, Optional ByVal IncludeSuperTable As Boolean = False, Optional ByVal IncludeHierarchies As Boolean = False) As Boolean
        Dim t As Short = AlchemyTableNo(TableInternalCode)
        If t = 0 Then Return True
        curAlchemyDef.Product(gProductCurrent).TableCurrent = t
        curAlchemy.Display.TableCode = curAlchemyDef.Product(gProductCurrent).Table(t).InternalCode
        Return False
    End Function

    Public Function AlchemyTableDescription(Optional ByVal SuperKeysNotDefinedMode As Boolean = False) As String
        If gProductCurrent < 1 Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If .TableCurrent < 1 Then Return ""
            Return .Table(.TableCurrent).Description
        End With
    End Function

    Public Function AlchemyTableCodeInternal() As String
        If gProductCurrent < 1 Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If .TableCurrent < 1 Then Return ""
            Return .Table(.TableCurrent).InternalCode
        End With
    End Function

    ''' <summary>
    ''' The current table's filter group: the query modes and actions it is open to.
    ''' </summary>
    Public Function AlchemyTableFilterGroup() As String
        If gProductCurrent < 1 Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If .TableCurrent < 1 Then Return ""
            Return If(.Table(.TableCurrent).FilterGroup, "")
        End With
    End Function

    Public Function AlchemyTableSqlTableName(Optional ByVal ResolveControlTags As Boolean = True) As String
        If gProductCurrent < 1 Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If .TableCurrent < 1 Then Return ""
            Return .Table(.TableCurrent).SqlTableName
        End With
    End Function

    Public Function AlchemyTableFactCategory() As String
        If gProductCurrent < 1 Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If .TableCurrent < 1 Then Return ""
            Return If(.Table(.TableCurrent).FactCategory, "")
        End With
    End Function

    Public Function AlchemyTableDimensionCategory() As String
        If gProductCurrent < 1 Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If .TableCurrent < 1 Then Return ""
            Return If(.Table(.TableCurrent).DimensionCategory, "")
        End With
    End Function

    Public Function AlchemyTableCodeUser() As String
        If gProductCurrent < 1 Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If .TableCurrent < 1 Then Return ""
            Return .Table(.TableCurrent).UserCode
        End With
    End Function

    ''' <summary>
    ''' The current table's extended description: the one its owners define ("" when none).
    ''' </summary>
    Public Function AlchemyTableDescriptionExtended(Optional ByVal SuperKeysNotDefinedMode As Boolean = False) As String
        If gProductCurrent < 1 Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If .TableCurrent < 1 Then Return ""
            Return If(.Table(.TableCurrent).ExtendedDesc, "")
        End With
    End Function

    ' The mandatory filters that AlchemyFieldManditoryFilterStart listed, handed out one at a time.
    Private _ManditoryFilters As New List(Of String)
    Private _ManditoryFilterNext As Integer

    ''' <summary>
    ''' Starts the list of the current query's mandatory filters: with SuperFieldsPlease the fields
    ''' of the product's super table first, then the fields of the current table marked mandatory,
    ''' each as a code path PRODUCT.TABLE.FIELD.
    ''' </summary>
    Public Function AlchemyFieldManditoryFilterStart(Optional ByRef SuperFieldsPlease As Boolean = False) As Object
        Dim f As Short
        _ManditoryFilters.Clear()
        _ManditoryFilterNext = 0
        If gProductCurrent < 1 Or gProductCurrent > curAlchemyDef.ProductCount Then Return Nothing
        With curAlchemyDef.Product(gProductCurrent)
            If SuperFieldsPlease And .SuperTable.Present And .SuperTable.TableNo > 0 Then
                For f = 1 To .Table(.SuperTable.TableNo).ItemCount
                    _ManditoryFilters.Add(.Code & "." & .Table(.SuperTable.TableNo).InternalCode & "." & .Table(.SuperTable.TableNo).Item(f).Code)
                Next
            End If
            If .TableCurrent > 0 Then
                For f = 1 To .Table(.TableCurrent).ItemCount
                    If .Table(.TableCurrent).Item(f).Manditory <> 0 Then
                        _ManditoryFilters.Add(.Code & "." & .Table(.TableCurrent).InternalCode & "." & .Table(.TableCurrent).Item(f).Code)
                    End If
                Next
            End If
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' The next mandatory filter in CodePath; True (and CodePath "") when the list is done.
    ''' </summary>
    Public Function AlchemyFieldManditoryFilterGet(ByRef CodePath As String) As Boolean
        If _ManditoryFilterNext >= _ManditoryFilters.Count Then
            CodePath = ""
            Return True
        End If
        CodePath = _ManditoryFilters(_ManditoryFilterNext)
        _ManditoryFilterNext += 1
        Return False
    End Function

    ''' <summary>
    ''' Finds a code path in the current product: "FIELD" in the current table, or "TABLE/FIELD"
    ''' ("/TABLE/FIELD", "TABLE.FIELD"). Returns False when it names no field.
    ''' </summary>
    Private Function AlchemyCodePathResolve(ByVal CodePath As String, ByRef TableNo As Short, ByRef FieldNo As Short) As Boolean
        Dim Parts() As String
        Dim FieldCode As String
        Dim f As Short

        TableNo = 0 : FieldNo = 0
        If gProductCurrent < 1 Or gProductCurrent > curAlchemyDef.ProductCount Then Return False
        Parts = Split(Trim(CodePath).Trim("/"c).Replace("."c, "/"c), "/")
        With curAlchemyDef.Product(gProductCurrent)
            If Parts.Length = 1 Then
                TableNo = .TableCurrent
            Else
                TableNo = AlchemyTableNo(Parts(Parts.Length - 2))
            End If
            If TableNo < 1 Then Return False
            FieldCode = UCase(Parts(Parts.Length - 1))
            For f = 1 To .Table(TableNo).ItemCount
                If .Table(TableNo).Item(f).Code = FieldCode Then
                    FieldNo = f
                    Return True
                End If
            Next
        End With
        Return False
    End Function

    Private Function AlchemyFieldOf(ByVal TableNo As Short, ByVal FieldNo As Short) As LE_ALCHEMY_FIELD_ITEM_STRUCT
        Return curAlchemyDef.Product(gProductCurrent).Table(TableNo).Item(FieldNo)
    End Function

    ''' <summary>
    ''' True when the code path names no field of the current product (like the engine's other
    ''' checks, True is the failure).
    ''' </summary>
    Public Function AlchemyFieldCodeCheck(ByVal CodePath As String) As Boolean
        Dim t, f As Short
        Return Not AlchemyCodePathResolve(CodePath, t, f)
    End Function

    Public Function AlchemyFieldDescriptionWithPath(ByVal CodePath As String, Optional ByVal AppendThisDescription As String = Nothing) As String
        Dim t, f As Short
        If Not AlchemyCodePathResolve(CodePath, t, f) Then Return AppendThisDescription
        Return curAlchemyDef.Product(gProductCurrent).Table(t).Description & "/" & xif(AppendThisDescription <> "", AppendThisDescription, AlchemyFieldOf(t, f).Description)
    End Function

    Public Function AlchemyFieldVarTypeFromCodePath(ByVal CodePath As String) As LS_ALCHEMY_FIELD_VARTYPE
        Dim t, f As Short
        If Not AlchemyCodePathResolve(CodePath, t, f) Then Return LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
        Return CType(AlchemyFieldOf(t, f).DataType, LS_ALCHEMY_FIELD_VARTYPE)
    End Function

    Public Function AlchemyFieldMaxLengthFromCodePath(ByVal CodePath As String) As Int16
        Dim t, f As Short
        If Not AlchemyCodePathResolve(CodePath, t, f) Then Return 0
        Return AlchemyFieldOf(t, f).MaxLength
    End Function

    ''' <summary>
    ''' True when the code path names a field of the current product's super table.
    ''' </summary>
    Public Function AlchemyFieldIsSuper(ByVal CodePath As String) As Boolean
        Dim t, f As Short
        If Not AlchemyCodePathResolve(CodePath, t, f) Then Return False
        With curAlchemyDef.Product(gProductCurrent).SuperTable
            Return .Present And .TableNo = t
        End With
    End Function

    ''' <summary>
    ''' The field's lookup: a dynamic list of the distinct values that its table holds in it,
    ''' sorted, each value its own filter code. ValueFrom and ValueTo (the current selection) and
    ''' AdditionCode pick nothing here. Nothing when the code path names no field.
    ''' </summary>
    Public Function AlchemyFieldLookupWindow(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef AdditionCode As String) As csDtoLookup
        Dim t, f As Short
        Dim ConIndex As Short = CShort(AlchemyConnectionIndex())
        If ConIndex = 0 OrElse Not AlchemyCodePathResolve(CodePath, t, f) Then Return Nothing
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT = AlchemyFieldOf(t, f)
        Dim Lookup As New csDtoLookup
        Dim List As New csDtoLookupDynamicList
        Dim Items As New List(Of csDtoLookupDynamicListItem)
        Dim Column As String = AlchemySqlName(ConIndex, Field.SQLref)

        Lookup.Category = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST
        Lookup.Title = Field.Description
        Select Case CType(Field.DataType, LS_ALCHEMY_FIELD_VARTYPE)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE, LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME : Lookup.DataType = csDtoLookup.LS_LOOKUP_DATATYPE.IS_DATE
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME : Lookup.DataType = csDtoLookup.LS_LOOKUP_DATATYPE.IS_TIME
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_LONG, LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY, LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE : Lookup.DataType = csDtoLookup.LS_LOOKUP_DATATYPE.IS_NUMBER
            Case Else : Lookup.DataType = csDtoLookup.LS_LOOKUP_DATATYPE.IS_STRING
        End Select
        List.Columns.Item = {New csDtoLookupColumnItem With {.Description = Field.Description, .Width = Field.MaxLength}}
        Using Cmd As IDbCommand = EngineBase.curcon.Item(ConIndex).db.IdbConnection.CreateCommand()
            Cmd.CommandText = "SELECT DISTINCT " & Column & " FROM " & AlchemySqlName(ConIndex, curAlchemyDef.Product(gProductCurrent).Table(t).SqlTableName) & " WHERE " & Column & " IS NOT NULL ORDER BY " & Column
            Using Reader As IDataReader = Cmd.ExecuteReader()
                While Reader.Read()
                    Dim Value As String = Trim(CStr(Reader(0)))
                    Items.Add(New csDtoLookupDynamicListItem With {.FilterCode = Value, .Value = {Value}})
                End While
            End Using
        End Using
        List.Item = Items.ToArray()
        Lookup.Details = List
        Return Lookup
    End Function

    ''' <summary>
    ''' The key that a table's filter group holds when the table is open to this query mode (the
    ''' keys that the table details read as its permissions); "" for the other modes.
    ''' </summary>
    Public Function AlchemyQueryModeFilter(ByVal QueryMode As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE) As Object
        Select Case QueryMode
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DATA_LINK : Return "DatLnk"
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_LINK : Return "SumLnk"
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_REPORT : Return "SumRpt"
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DETAIL_REPORT : Return "DetRpt"
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_TASK : Return "Task"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' The current product's tables as a lookup (code and description): those whose filter group
    ''' holds FilterGroup, or all of them when ShowHiddenTables. TableInternalCode (the current
    ''' choice) picks nothing here.
    ''' </summary>
    Public Function AlchemyTableWindow(ByRef Title As String, ByRef FilterGroup As String, ByRef TableInternalCode As String, ByVal ShowHiddenTables As Boolean) As csDtoLookup
        Dim t As Short
        Dim Lookup As New csDtoLookup
        Dim List As New csDtoLookupDynamicList
        Dim Items As New List(Of csDtoLookupDynamicListItem)

        If gProductCurrent < 1 Or gProductCurrent > curAlchemyDef.ProductCount Then Return Nothing
        Lookup.Category = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST
        Lookup.DataType = csDtoLookup.LS_LOOKUP_DATATYPE.IS_TABLE
        Lookup.Title = Title
        List.Columns.Item = {New csDtoLookupColumnItem With {.Description = "Code"}, New csDtoLookupColumnItem With {.Description = "Description"}}
        For t = 1 To curAlchemyDef.Product(gProductCurrent).TableCount
            Dim Table As LE_ALCHEMY_TABLE_ITEM_STRUCT = curAlchemyDef.Product(gProductCurrent).Table(t)
            If ShowHiddenTables OrElse (FilterGroup <> "" And InStr(Table.FilterGroup, FilterGroup) <> 0) Then
                Items.Add(New csDtoLookupDynamicListItem With {.FilterCode = Table.InternalCode, .Value = {Table.InternalCode, Table.Description}})
            End If
        Next
        List.Item = Items.ToArray()
        Lookup.Details = List
        Return Lookup
    End Function

#End Region

#Region "The current query"

    Public Function AlchemyQueryModeGet() As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE
        Return curAlchemy.QueryMode
    End Function

    Public Sub AlchemyQueryModeSet(ByVal QueryMode As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE)
        curAlchemy.QueryMode = QueryMode
    End Sub

    ''' <summary>
    ''' Clears the current query: the product and table choice (ClearProduct), the filters and
    ''' the outputs, and closes an open result.
    ''' </summary>
    Public Sub AlchemyClear(ByVal ClearProduct As Boolean, ByVal ClearFilter As Boolean, ByVal ClearOutput As Boolean)
        AlchemyExecuteExit()
        If ClearProduct Then
            gProductCurrent = 0
            curAlchemy.Display.TableCode = ""
        End If
        If ClearFilter Then
            curAlchemy.Filter.FilterCount = 0
            ReDim curAlchemy.Filter.Item(0)
        End If
        If ClearOutput Then
            curAlchemy.Output.OutputCount = 0
            ReDim curAlchemy.Output.Item(0)
            curAlchemy.Output.Map.Count = 0
            ReDim curAlchemy.Output.Map.Item(0)
        End If
    End Sub

    ''' <summary>
    ''' Adds an output column for a field of the current product. Returns False when the code path
    ''' names no field.
    ''' </summary>
    Friend Function AlchemyQueryOutputAdd(ByVal CodePath As String, ByVal ExtractMode As LS_ALCHEMY_EXTRACT_MODE, ByVal SortOrder As Short, ByVal SortDirection As LS_ALCHEMY_SORT, ByVal Caption As String, Optional ByVal ReverseSign As Boolean = False) As Boolean
        Dim t, f As Short
        If Not AlchemyCodePathResolve(CodePath, t, f) Then Return False
        With curAlchemy.Output
            .OutputCount += 1S
            ReDim Preserve .Item(.OutputCount)
            .Item(.OutputCount).CodePath = CodePath
            .Item(.OutputCount).CodePathNo = .OutputCount
            .Item(.OutputCount).TableNo = t
            .Item(.OutputCount).FieldNo = f
            .Item(.OutputCount).ExtractMode = ExtractMode
            .Item(.OutputCount).ExtractModeOrginal = ExtractMode
            .Item(.OutputCount).SortOrder = SortOrder
            .Item(.OutputCount).SortDirection = SortDirection
            .Item(.OutputCount).ExtractReverseSign = ReverseSign
            .Item(.OutputCount).AsDescription = Caption
            .Item(.OutputCount).ExtendedOptions = ""
            .Map.Count = .OutputCount
            ReDim Preserve .Map.Item(.Map.Count)
            .Map.Item(.Map.Count).ValueIndex = .OutputCount
            .Map.Item(.Map.Count).Header = AlchemyFieldOf(t, f).Code
            .Map.Item(.Map.Count).IsAlias = (Caption <> "")
            .Map.Item(.Map.Count).Caption = CStr(xif(Caption <> "", Caption, AlchemyFieldOf(t, f).Description))
        End With
        Return True
    End Function

    ''' <summary>
    ''' Adds a filter on a field of the current product. Returns False when the code path names
    ''' no field.
    ''' </summary>
    Friend Function AlchemyQueryFilterAdd(ByVal CodePath As String, ByVal Compare As LS_ALCHEMY_FILTER_COMPARE, ByVal Value1 As String, ByVal Value2 As String, ByVal UpperCase As Boolean) As Boolean
        Dim t, f As Short
        If Not AlchemyCodePathResolve(CodePath, t, f) Then Return False
        With curAlchemy.Filter
            .FilterCount += 1S
            ReDim Preserve .Item(.FilterCount)
            .Item(.FilterCount).Initialize()
            .Item(.FilterCount).CodePath = CodePath
            .Item(.FilterCount).CodePathNo = .FilterCount
            .Item(.FilterCount).TableNo = t
            .Item(.FilterCount).FieldNo = f
            .Item(.FilterCount).Compare = Compare
            .Item(.FilterCount).Value(1) = Value1
            .Item(.FilterCount).Value(2) = Value2
            .Item(.FilterCount).UpperCase = UpperCase
            .Item(.FilterCount).ExtendedOptions = ""
            .Item(.FilterCount).ValueDisplay(1) = Value1
            .Item(.FilterCount).ValueDisplay(2) = Value2
            AlchemyFilterCompareOperatorsSet(.Item(.FilterCount).ValueDisplay(1), .Item(.FilterCount).ValueDisplay(2), UpperCase, Compare)
        End With
        Return True
    End Function

    Public Function AlchemyOutputCodePath(ByVal no As Short, Optional ByVal AdjustSystemUDOs As Boolean = True) As String
        With curAlchemy.Output
            Return .Item(.Map.Item(no).ValueIndex).CodePath
        End With
    End Function

    Public Function AlchemyFieldVariableType(ByVal no As Short) As LS_ALCHEMY_FIELD_VARTYPE
        With curAlchemy.Output.Item(curAlchemy.Output.Map.Item(no).ValueIndex)
            Select Case .ExtractMode
                Case LS_ALCHEMY_EXTRACT_MODE.IS_COUNT, LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_COUNT
                    Return LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
                Case LS_ALCHEMY_EXTRACT_MODE.IS_AVERAGE, LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_AVERAGE
                    Return LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
            End Select
            Return CType(AlchemyFieldOf(.TableNo, .FieldNo).DataType, LS_ALCHEMY_FIELD_VARTYPE)
        End With
    End Function

    Public Function AlchemyFieldMaxLength(ByVal no As Short) As Short
        With curAlchemy.Output.Item(curAlchemy.Output.Map.Item(no).ValueIndex)
            Return AlchemyFieldOf(.TableNo, .FieldNo).MaxLength
        End With
    End Function

#End Region

#Region "Execution"

    Private Function AlchemySqlName(ByVal ConIndex As Short, ByVal Name As String) As String
        With EngineBase.curcon.Item(ConIndex).db
            Return .SqlQuotePrefix & Name & .SqlQuoteSuffix
        End With
    End Function

    ''' <summary>
    ''' Builds the SQL of the current query (outputs, filters as parameters, grouping when some
    ''' outputs are aggregated, the sort) and the parameter values it takes.
    ''' </summary>
    Private Function AlchemySqlBuild(ByVal ConIndex As Short, ByVal Values As List(Of Object)) As String
        Dim Columns As New List(Of String)
        Dim GroupBy As New List(Of String)
        Dim Where As New List(Of String)
        Dim Sort As New SortedList(Of Integer, String)
        Dim Aggregated As Boolean
        Dim i As Short
        Dim Product As LE_ALCHEMY_DEF_PRODUCT_ITEM_STRUCT = curAlchemyDef.Product(gProductCurrent)
        Dim Expr, Column As String

        For i = 1 To curAlchemy.Output.OutputCount
            With curAlchemy.Output.Item(i)
                Expr = AlchemySqlName(ConIndex, Product.Table(.TableNo).Item(.FieldNo).SQLref)
                Select Case .ExtractMode
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_SUM : Column = "SUM(" & Expr & ")"
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_COUNT : Column = "COUNT(" & Expr & ")"
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_AVERAGE : Column = "AVG(" & Expr & ")"
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_MIN : Column = "MIN(" & Expr & ")"
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_MAX : Column = "MAX(" & Expr & ")"
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_SUM : Column = "SUM(DISTINCT " & Expr & ")"
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_COUNT : Column = "COUNT(DISTINCT " & Expr & ")"
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_AVERAGE : Column = "AVG(DISTINCT " & Expr & ")"
                    Case Else
                        Column = Expr
                        GroupBy.Add(Expr)
                End Select
                If Column <> Expr Then Aggregated = True
                Columns.Add(Column)
                If .SortOrder > 0 And Not Sort.ContainsKey(.SortOrder) Then Sort.Add(.SortOrder, Column & CStr(xif(.SortDirection = LS_ALCHEMY_SORT.IS_DESCENDING, " DESC", "")))
            End With
        Next

        For i = 1 To curAlchemy.Filter.FilterCount
            With curAlchemy.Filter.Item(i)
                Expr = AlchemySqlName(ConIndex, Product.Table(.TableNo).Item(.FieldNo).SQLref)
                If .UpperCase Then Expr = "UPPER(" & Expr & ")"
                If If(.Value(1), "").StartsWith("<<") And (.Compare = LS_ALCHEMY_FILTER_COMPARE.IS_EQUAL Or .Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL) Then
                    ' A list of values: "<<a,b".
                    Dim List() As String = Split(.Value(1).Substring(2), ",")
                    Where.Add(Expr & CStr(xif(.Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL, " NOT IN (", " IN (")) & String.Join(", ", List.Select(Function(v) "?")) & ")")
                    For Each Item As String In List
                        Values.Add(CStr(xif(.UpperCase, UCase(Trim(Item)), Trim(Item))))
                    Next
                    Continue For
                End If
                Select Case .Compare
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_ALL, LS_ALCHEMY_FILTER_COMPARE.IS_NONE : Continue For
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_NULL : Where.Add(Expr & " IS NULL") : Continue For
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_NOT_NULL : Where.Add(Expr & " IS NOT NULL") : Continue For
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_BETWEEN : Where.Add(Expr & " BETWEEN ? AND ?")
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN : Where.Add(Expr & " NOT BETWEEN ? AND ?")
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL : Where.Add(Expr & " <> ?")
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN : Where.Add(Expr & " > ?")
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN_OR_EQUAL : Where.Add(Expr & " >= ?")
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN : Where.Add(Expr & " < ?")
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN_OR_EQUAL : Where.Add(Expr & " <= ?")
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_LIKE : Where.Add(Expr & " LIKE ?")
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE : Where.Add(Expr & " NOT LIKE ?")
                    Case Else : Where.Add(Expr & " = ?")
                End Select
                Values.Add(CStr(xif(.UpperCase, UCase(.Value(1)), .Value(1))))
                If .Compare = LS_ALCHEMY_FILTER_COMPARE.IS_BETWEEN Or .Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN Then Values.Add(CStr(xif(.UpperCase, UCase(.Value(2)), .Value(2))))
            End With
        Next

        AlchemySqlBuild = "SELECT " & String.Join(", ", Columns) & vbLf & "FROM " & AlchemySqlName(ConIndex, Product.Table(Product.TableCurrent).SqlTableName)
        If Where.Count > 0 Then AlchemySqlBuild &= vbLf & "WHERE " & String.Join(" AND ", Where)
        If Aggregated And GroupBy.Count > 0 Then AlchemySqlBuild &= vbLf & "GROUP BY " & String.Join(", ", GroupBy)
        If Sort.Count > 0 Then AlchemySqlBuild &= vbLf & "ORDER BY " & String.Join(", ", Sort.Values)
    End Function

    ''' <summary>
    ''' Runs the current query on the product's connection and stands on its first row. Returns
    ''' True on failure, with the error and the SQL in the feedback fields. A product in demo
    ''' mode gives no more rows than the session's transaction limit.
    ''' </summary>
    Public Function AlchemyExecute(ByRef SQL As String) As Boolean
        Dim ConIndex As Short
        Dim Values As New List(Of Object)
        Dim Started As Date = Now

        AlchemyExecuteExit()
        curAlchemy.FeedBackSqlErrorDesc = ""
        curAlchemy.FeedBackSqlErrorSqlcmd = ""
        curAlchemy.FeedBackDemoMode = False
        Try
            ConIndex = CShort(AlchemyConnectionIndex())
            If ConIndex = 0 Then Throw New InvalidOperationException("No product is current")
            If curAlchemyDef.Product(gProductCurrent).TableCurrent < 1 Then Throw New InvalidOperationException("No table is current")
            If curAlchemy.Output.OutputCount < 1 Then Throw New InvalidOperationException("The query has no output")
            SQL = AlchemySqlBuild(ConIndex, Values)
            curAlchemy.FeedBackSqlDebug = SQL
            curAlchemy.Output.SQLcmd = SQL
            _ExecuteCommand = EngineBase.curcon.Item(ConIndex).db.IdbConnection.CreateCommand()
            _ExecuteCommand.CommandText = SQL
            For Each Value As Object In Values
                Dim Parm As IDbDataParameter = _ExecuteCommand.CreateParameter()
                Parm.Value = Value
                _ExecuteCommand.Parameters.Add(Parm)
            Next
            _ExecuteReader = _ExecuteCommand.ExecuteReader()
            _ExecuteRows = 0
            curAlchemy.FeedBackDemoMode = (curAlchemy.TransLimit > 0)
            AlchemyExecuteRowRead()
            curAlchemy.FeedBackQueryTimeSec = (Now - Started).TotalSeconds
            Return False
        Catch ex As Exception
            curAlchemy.FeedBackSqlErrorDesc = ex.Message
            curAlchemy.FeedBackSqlErrorSqlcmd = SQL
            EngineBase.LogMessage("AlchemyExecute", ex.Message & vbLf & SQL)
            AlchemyExecuteExit()
            Return True
        End Try
    End Function

    Private Sub AlchemyExecuteRowRead()
        Dim i As Short
        If _ExecuteReader Is Nothing Then
            _ExecuteEof = True
        ElseIf curAlchemy.TransLimit > 0 And _ExecuteRows >= curAlchemy.TransLimit Then
            _ExecuteEof = True
        ElseIf curAlchemy.SqlTop.LimitNumber > 0 And Not curAlchemy.SqlTop.IsPercent And _ExecuteRows >= curAlchemy.SqlTop.LimitNumber Then
            _ExecuteEof = True
        ElseIf Not _ExecuteReader.Read() Then
            _ExecuteEof = True
        Else
            _ExecuteEof = False
            _ExecuteRows += 1
            For i = 1 To curAlchemy.Output.OutputCount
                curAlchemy.Output.Item(i).Value = _ExecuteReader.GetValue(i - 1)
                If IsDBNull(curAlchemy.Output.Item(i).Value) Then curAlchemy.Output.Item(i).Value = Nothing
            Next
        End If
        If _ExecuteEof Then AlchemyExecuteExit()
    End Sub

    Public Function AlchemyExecuteEof() As Boolean
        Return _ExecuteEof
    End Function

    Public Sub AlchemyExecuteMoveNext()
        AlchemyExecuteRowRead()
    End Sub

    ''' <summary>
    ''' Closes the open result; the query reads as at its end.
    ''' </summary>
    Public Sub AlchemyExecuteExit()
        _ExecuteEof = True
        If _ExecuteReader IsNot Nothing Then
            Try
                _ExecuteReader.Close()
            Catch
            End Try
            _ExecuteReader = Nothing
        End If
        If _ExecuteCommand IsNot Nothing Then
            _ExecuteCommand.Dispose()
            _ExecuteCommand = Nothing
        End If
    End Sub

#End Region

#Region "Query buffer, top and filter operators"

    ''' <summary>
    ''' Takes a query in the engine's SQL: read by the query-language parser into a query DTO and
    ''' handed on as AlchemyQueryTransfer takes it (for the logged-on user's session when there is
    ''' one). ErrorMessages gets the parser's or the
    ''' engine's feedback.
    ''' </summary>
    Public Function AlchemyQueryBufferSet(ByRef Buffer As String, ByRef ErrorMessages As String) As csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK
        Dim Query As csDtoQueryItem
        Dim FeedBack As csDtoQueryFeedBackList

        ErrorMessages = ""
        Try
            Query = New AlriVikqlParser().ParseQueryDTO(Buffer)
        Catch ex As Exception
            ErrorMessages = ex.Message
            Return csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_INVALID_BUFFER
        End Try
        FeedBack = AlchemyQueryTransfer(Query, csDtoQuery.LS_QUERY_VALIDATION.IS_ALL, Not AlchemyUserIsLoggedOn())
        curAlchemy.QuerySqlBuffer.DebugMode = Query.DebugMode
        If FeedBack.Item Is Nothing Then Return csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_OK
        For Each Item As csDtoQueryFeedBackItem In FeedBack.Item
            ErrorMessages &= Item.UserMessage
        Next
        Select Case FeedBack.Item(0).Category
            Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE : Return csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_INVALID_PRODUCT_CODE
            Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE : Return csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_INVALID_TABLE_CODE
            Case Else : Return csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_INVALID_BUFFER
        End Select
    End Function

    ''' <summary>
    ''' The row limit of the query: a number of rows, or a percentage ("10%"); "" for none.
    ''' </summary>
    Public Sub AlchemyQueryTopSet(ByVal Top As String)
        curAlchemy.SqlTop.IsPercent = (InStr(Top, "%") <> 0)
        curAlchemy.SqlTop.LimitNumber = CInt(Val(Top))
    End Sub

    Public Function AlchemyQueryTopGet() As String
        If curAlchemy.SqlTop.LimitNumber <= 0 Then Return ""
        Return CStr(curAlchemy.SqlTop.LimitNumber) & CStr(xif(curAlchemy.SqlTop.IsPercent, "%", ""))
    End Function

    ''' <summary>
    ''' The filter values as the engine keeps them for display: the comparison written into the
    ''' values ("^" upper case first, then "&lt;&gt;", "&gt;=", "&lt;=", "&gt;" or "&lt;"
    ''' before the first value; two values a range; a "%" a pattern).
    ''' </summary>
    Private Shared Sub AlchemyFilterCompareOperatorsSet(ByRef Value1 As String, ByRef Value2 As String, ByVal UpperCase As Boolean, ByVal Compare As LS_ALCHEMY_FILTER_COMPARE)
        Select Case Compare
            Case LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL, LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN, LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE : Value1 = "<>" & Value1
            Case LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN_OR_EQUAL : Value1 = ">=" & Value1
            Case LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN_OR_EQUAL : Value1 = "<=" & Value1
            Case LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN : Value1 = ">" & Value1
            Case LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN : Value1 = "<" & Value1
        End Select
        If Compare <> LS_ALCHEMY_FILTER_COMPARE.IS_BETWEEN And Compare <> LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN Then Value2 = ""
        If UpperCase Then Value1 = "^" & Value1
    End Sub

    ''' <summary>
    ''' Reads the comparison and the upper-case flag back out of two filter values kept as
    ''' AlchemyFilterCompareOperatorsSet writes them; RemoveOperators leaves the bare values.
    ''' </summary>
    Public Sub AlchemyFilterCompareOperatorsGet(ByRef Value1 As String, ByRef Value2 As String, ByRef UpperCase As Boolean, ByRef Compare As LS_ALCHEMY_FILTER_COMPARE, ByVal RemoveOperators As Boolean)
        Dim Text As String = CStr(xif(Value1 Is Nothing, "", Value1))
        Dim Negate As Boolean

        UpperCase = Text.StartsWith("^")
        If UpperCase Then Text = Text.Substring(1)
        Compare = LS_ALCHEMY_FILTER_COMPARE.IS_EQUAL
        Select Case True
            Case Text.StartsWith("<>") : Negate = True : Text = Text.Substring(2) : Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL
            Case Text.StartsWith(">=") : Text = Text.Substring(2) : Compare = LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN_OR_EQUAL
            Case Text.StartsWith("<=") : Text = Text.Substring(2) : Compare = LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN_OR_EQUAL
            Case Text.StartsWith(">") : Text = Text.Substring(1) : Compare = LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN
            Case Text.StartsWith("<") : Text = Text.Substring(1) : Compare = LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN
        End Select
        If Value2 <> "" Then
            Compare = CType(xif(Negate, LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN, LS_ALCHEMY_FILTER_COMPARE.IS_BETWEEN), LS_ALCHEMY_FILTER_COMPARE)
        ElseIf InStr(Text, "%") <> 0 And (Compare = LS_ALCHEMY_FILTER_COMPARE.IS_EQUAL Or Negate) Then
            Compare = CType(xif(Negate, LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE, LS_ALCHEMY_FILTER_COMPARE.IS_LIKE), LS_ALCHEMY_FILTER_COMPARE)
        End If
        If RemoveOperators Then Value1 = Text
    End Sub

#End Region

#Region "Session, pool and code checks"

    ''' <summary>
    ''' True while the current user session of this engine is logged on.
    ''' </summary>
    Public Function AlchemyUserIsLoggedOn() As Boolean
        If curUserSession Is Nothing Then Return False
        If gUserSessionCurrent < 1 Or gUserSessionCurrent > curUserSession.Count Then Return False
        If curUserSession.Item(gUserSessionCurrent) Is Nothing Then Return False
        Return curUserSession.Item(gUserSessionCurrent).Active
    End Function

    ' The sub-connection of the pool that the current query uses (0 for none).
    Private _ConnectionPoolIndex As Short

    ''' <summary>
    ''' True while the current query runs on a sub-connection of the pool.
    ''' </summary>
    Public Function AlchemyConnectionPoolActive() As Boolean
        If _ConnectionPoolIndex < 1 Or curSubConnectionPool Is Nothing Then Return False
        Return _ConnectionPoolIndex <= curSubConnectionPool.Count
    End Function

    ''' <summary>
    ''' True (with a warning naming the caller, when one is given) when no product is current.
    ''' </summary>
    Public Function AlchemyProductCodeIndexCheck(Optional ByVal Caller As String = "") As Boolean
        If gProductCurrent >= 1 And gProductCurrent <= curAlchemyDef.ProductCount Then Return False
        If Caller <> "" Then Engine.Debug.WarningWindow(Caller, "No product is current")
        Return True
    End Function

    ''' <summary>
    ''' The table and field numbers of a code path in the current product. Returns True (with a
    ''' warning naming the caller, when one is given) when it names no field.
    ''' </summary>
    Public Function AlchemyNo(ByVal CodePath As String, ByRef TableNo As Short, ByRef FieldNo As Short, ByVal Level As Short, ByVal Caller As String) As Boolean
        If AlchemyCodePathResolve(CodePath, TableNo, FieldNo) Then Return False
        If Caller <> "" Then Engine.Debug.WarningWindow(Caller, "Invalid code path '" & CodePath & "'")
        Return True
    End Function

#End Region

#Region "Field details, lookups and the table cursor"

    ''' <summary>
    ''' The definition of the field that a code path names in the current product; False (and an
    ''' empty field) when it names none.
    ''' </summary>
    Private Function AlchemyFieldFind(ByVal CodePath As String, ByRef Field As LE_ALCHEMY_FIELD_ITEM_STRUCT, Optional ByRef TableNo As Short = 0) As Boolean
        Dim f As Short
        Field = New LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyCodePathResolve(CodePath, TableNo, f) Then Return False
        Field = AlchemyFieldOf(TableNo, f)
        Return True
    End Function

    Public Function AlchemyFieldDescriptionFromCodePath(ByVal CodePath As String) As String
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CodePath, Field) Then Return ""
        Return Field.Description
    End Function

    Public Function AlchemyFieldDecimalPlacesFromCodePath(ByVal CodePath As String) As Int16
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return Field.DecimalPlaces
    End Function

    ''' <summary>
    ''' The level of the field in its table's tree: 1 for a field of the table itself (the
    ''' definition read from the catalogue holds no joins to go deeper); 0 when the code path names
    ''' no field.
    ''' </summary>
    Public Function AlchemyFieldLevel(ByVal CodePath As String) As Int16
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CodePath, Field) Then Return 0
        Return 1
    End Function

    ''' <summary>
    ''' True when the field's group filter holds the keyword (Sum, Special, SuppressOutput,
    ''' TableModifier ...).
    ''' </summary>
    Public Function AlchemyFieldHasGroupFilter(ByVal CodePath As String, ByRef GroupFilterCode As String) As Boolean
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CodePath, Field) Or GroupFilterCode = "" Then Return False
        Return InStr(1, Field.GroupFilter, GroupFilterCode, CompareMethod.Text) <> 0
    End Function

    Public Function AlchemyFieldExtendedBuffer(ByVal CodePath As String) As Object
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return If(Field.ExtendedAttributes, "")
    End Function

    Public Function AlchemyFieldIsUniqueCodeFromCodePath(ByVal CodePath As String) As Boolean
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return Field.IsUniqueCode
    End Function

    Public Function AlchemyFieldIsCombinationFieldFromCodePath(ByVal CodePath As String) As Object
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return Field.IsCombinationField
    End Function

    Public Function AlchemyFieldCateoryCodeFromCodePath(ByVal CodePath As String) As Object
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return If(Field.CategoryCode, "")
    End Function

    Public Function AlchemyFieldRelatedFieldFromCodePath(ByVal CodePath As String) As Object
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return If(Field.RelatedField, "")
    End Function

    ''' <summary>
    ''' The field's SQL type (LE_ALCHEMY_SQLTYPE): plain, join, join lookup, group start or end,
    ''' hierarchy, user defined output.
    ''' </summary>
    Public Function AlchemyFieldSQLType(ByVal CodePath As String) As Object
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return CType(Field.SQLType, LE_ALCHEMY_SQLTYPE)
    End Function

    ''' <summary>
    ''' How the field may be filtered: by range, by a single value, or not at all (also when the
    ''' code path names no field).
    ''' </summary>
    Public Function AlchemyFieldRange(ByVal CodePath As String) As LS_ALCHEMY_FIELD_RANGE
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CodePath, Field) Then Return LS_ALCHEMY_FIELD_RANGE.IS_DENIED
        Return CType(Field.FilterRange, LS_ALCHEMY_FIELD_RANGE)
    End Function

    ''' <summary>
    ''' A header is a node of the field tree that holds no value of its own.
    ''' </summary>
    Public Function AlchemyFieldIsHeader(ByVal CodePath As String) As Boolean
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CodePath, Field) Then Return False
        Return Field.DataType = LS_ALCHEMY_FIELD_VARTYPE.IS_NODE
    End Function

    ''' <summary>
    ''' A calculated field is a user defined output of the dictionary.
    ''' </summary>
    Public Function AlchemyFieldIsCalculated(ByRef CodePath As String) As Boolean
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CodePath, Field) Then Return False
        Return Field.SQLType = LE_ALCHEMY_SQLTYPE.IS_USER_DEFINED_OUTPUT
    End Function

    ''' <summary>
    ''' True for the dictionary's own hierarchy fields (unless AgoraHierarchiesOnly) and for fields
    ''' that one of the product's hierarchies is built on.
    ''' </summary>
    Public Function AlchemyFieldIsHierarchy(ByRef CodePath As Object, ByRef AgoraHierarchiesOnly As Object, ByRef QuickCheck As Object) As Boolean
        Dim t, f, ht, hf As Short
        If Not AlchemyCodePathResolve(CStr(CodePath), t, f) Then Return False
        If Not CBool(AgoraHierarchiesOnly) And AlchemyFieldOf(t, f).SQLType = LE_ALCHEMY_SQLTYPE.IS_HIERARCHY Then Return True
        With curAlchemyDef.Product(gProductCurrent).Hierarchies
            For h As Integer = 1 To .Count
                If AlchemyCodePathResolve(.Item(h).CodePath, ht, hf) AndAlso ht = t And hf = f Then Return True
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' A hierarchy can be built on a plain code field: a string that is no join, group, header
    ''' or user defined output.
    ''' </summary>
    Public Function AlchemyFieldIsHierarchyPossible(ByRef CodePath As String) As Boolean
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CodePath, Field) Then Return False
        If Field.DataType <> LS_ALCHEMY_FIELD_VARTYPE.IS_STRING Then Return False
        Select Case CType(Field.SQLType, LE_ALCHEMY_SQLTYPE)
            Case LE_ALCHEMY_SQLTYPE.IS_JOIN, LE_ALCHEMY_SQLTYPE.IS_JOIN_XML, LE_ALCHEMY_SQLTYPE.IS_JOIN_LOOKUP, LE_ALCHEMY_SQLTYPE.IS_START, LE_ALCHEMY_SQLTYPE.IS_END, LE_ALCHEMY_SQLTYPE.IS_USER_DEFINED_OUTPUT
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' A table modifier is a field of the product's super table marked TableModifier.
    ''' </summary>
    Public Function AlchemyFieldTableModifierIs(ByRef CodePath As String) As Boolean
        Return AlchemyFieldIsSuper(CodePath) AndAlso AlchemyFieldHasGroupFilter(CodePath, LS_ALCHEMY_FIELD_TABLE_MODIFIER_KEYWORD)
    End Function

    ''' <summary>
    ''' True (with the modifier's code path) when the product has table modifiers and the field is
    ''' not on the super table itself: its values then depend on the modifier's value.
    ''' </summary>
    Public Function AlchemyFieldTableModifierRequired(ByRef CodePath As String, ByRef TableModCodePath As String) As Boolean
        Dim t, f As Short
        If Not AlchemyCodePathResolve(CodePath, t, f) Then Return False
        With curAlchemyDef.Product(gProductCurrent)
            If Not .SuperTable.TableModifiersPresent Or .SuperTable.TableNo < 1 Or .SuperTable.TableNo = t Then Return False
            For m As Short = 1 To .Table(.SuperTable.TableNo).ItemCount
                If InStr(1, .Table(.SuperTable.TableNo).Item(m).GroupFilter, LS_ALCHEMY_FIELD_TABLE_MODIFIER_KEYWORD, CompareMethod.Text) <> 0 Then
                    TableModCodePath = .Table(.SuperTable.TableNo).InternalCode & "." & .Table(.SuperTable.TableNo).Item(m).Code
                    Return True
                End If
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' True when a lookup of the product reads this field's value: its SQL names the field's code
    ''' as a tag ({CODE}).
    ''' </summary>
    Public Function AlchemyFieldIsLookupDriver(ByRef CodePath As String) As Boolean
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CodePath, Field) Then Return False
        With curAlchemyDef.Product(gProductCurrent).Lookup
            For l As Integer = 1 To .Count
                If InStr(1, .Table(l).SQLcmd, "{" & Field.Code & "}", CompareMethod.Text) <> 0 Then Return True
            Next
        End With
        Return False
    End Function

    Public Function AlchemyFieldConvAndCheck(ByVal CodePath As String) As Object
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return If(Field.ConvAndCheck, "")
    End Function

    ''' <summary>
    ''' The internal code of the table that holds the code path's field ("" when none).
    ''' </summary>
    Public Function AlchemyCodePathGetTable(ByRef CodePath As Object, ByRef IsJoin As Object) As Object
        Dim t As Short
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        If Not AlchemyFieldFind(CStr(CodePath), Field, t) Then Return ""
        Return curAlchemyDef.Product(gProductCurrent).Table(t).InternalCode
    End Function

    ''' <summary>
    ''' The lookup code of the field ("" when it has no lookup).
    ''' </summary>
    Public Function AlchemyLookupCode(ByRef CodePath As String) As String
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        AlchemyFieldFind(CodePath, Field)
        Return If(Field.Lookup, "")
    End Function

    ''' <summary>
    ''' The index of a lookup of the current product in LookupIndex; True (with a warning naming
    ''' the caller, when one is given) when there is none.
    ''' </summary>
    Public Function AlchemyLookupIndex(ByRef LookupCode As Object, ByRef LookupIndex As Object, ByRef Caller As Object) As Object
        With curAlchemyDef.Product(gProductCurrent).Lookup
            For l As Short = 1 To .Count
                If UCase(.Table(l).Code) = UCase(Trim(CStr(LookupCode))) Then
                    LookupIndex = l
                    Return False
                End If
            Next
        End With
        If CStr(Caller) <> "" Then Engine.Debug.WarningWindow(CStr(Caller), "Invalid lookup code '" & CStr(LookupCode) & "'")
        Return True
    End Function

    Public Function AlchemyLookupCategory(ByRef LookupCode As Object, ByRef LookupIndex As Object, ByRef Caller As Object) As LS_ALCHEMY_LOOKUP
        Dim l As Object = 0
        If CBool(AlchemyLookupIndex(LookupCode, l, Caller)) Then Return LS_ALCHEMY_LOOKUP.IS_NONE
        LookupIndex = l
        Return CType(curAlchemyDef.Product(gProductCurrent).Lookup.Table(CShort(l)).Category, LS_ALCHEMY_LOOKUP)
    End Function

    ''' <summary>
    ''' LIKE filters and segments (SUBSTRING) are possible on every SQL database that a product is
    ''' connected to; not without a current product.
    ''' </summary>
    Public Function AlchemyIsSqlLikePossible() As Boolean
        Return AlchemyConnectionEngine() <> csEngineConstants.LS_CONNECTION.IS_NONE
    End Function

    Public Function AlchemyIsSqlSegmentPossible() As Boolean
        Return AlchemyConnectionEngine() <> csEngineConstants.LS_CONNECTION.IS_NONE
    End Function

    ''' <summary>
    ''' The current product's code without a sub code: its main product code.
    ''' </summary>
    Public Function AlchemyProductCodeBase() As String
        If gProductCurrent < 1 Or gProductCurrent > curAlchemyDef.ProductCount Then Return ""
        Return If(curAlchemyDef.Product(gProductCurrent).DisplayCodeNoSub, curAlchemyDef.Product(gProductCurrent).Code)
    End Function

    ''' <summary>
    ''' True when the current product has no such table (like the engine's other checks, True is
    ''' the failure).
    ''' </summary>
    Public Function AlchemyTableCodeCheck(ByRef TableInternalCode As String) As Boolean
        Return AlchemyTableNo(TableInternalCode) = 0
    End Function

    ''' <summary>
    ''' The user code and description of a table of the current product; True when there is no
    ''' such table.
    ''' </summary>
    Public Function AlchemyTableGetDetails(ByRef TableInternalCode As String, ByRef TableUserCode As String, ByRef Description As String) As Boolean
        Dim t As Short = AlchemyTableNo(TableInternalCode)
        If t = 0 Then Return True
        TableUserCode = curAlchemyDef.Product(gProductCurrent).Table(t).UserCode
        Description = curAlchemyDef.Product(gProductCurrent).Table(t).Description
        Return False
    End Function

    ''' <summary>
    ''' The table cursor (AlchemyTableFind, then MoveNext) stands past the product's last table.
    ''' </summary>
    Public Function AlchemyTableEof() As Boolean
        If gProductCurrent < 1 Or gProductCurrent > curAlchemyDef.ProductCount Then Return True
        With curAlchemyDef.Product(gProductCurrent)
            Return .TableCurrent < 1 Or .TableCurrent > .TableCount
        End With
    End Function

    Public Function AlchemyTableMoveNext() As Object
        If AlchemyTableEof() Then Return Nothing
        With curAlchemyDef.Product(gProductCurrent)
            .TableCurrent += 1S
            If .TableCurrent <= .TableCount Then curAlchemy.Display.TableCode = .Table(.TableCurrent).InternalCode
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' The current table can be shown: not denied, nor (ApplyUserProfileTableAccessLogic) among
    ''' the product's tables denied to the user (a comma list), and (ApplyFilterLogic) open to the
    ''' current query mode.
    ''' </summary>
    Public Function AlchemyTableVisible(Optional ByVal ApplyUserProfileTableAccessLogic As Boolean = True, Optional ByVal ApplyFilterLogic As Boolean = True) As Boolean
        If AlchemyTableEof() Then Return False
        With curAlchemyDef.Product(gProductCurrent)
            If .Table(.TableCurrent).AccessDenied Then Return False
            If ApplyUserProfileTableAccessLogic AndAlso Array.IndexOf(Split(UCase(If(.TableAccessDeniedInternalCodes, "")), ","), UCase(.Table(.TableCurrent).InternalCode)) >= 0 Then Return False
            If ApplyFilterLogic AndAlso InStr(.Table(.TableCurrent).FilterGroup, CStr(AlchemyQueryModeFilter(curAlchemy.QueryMode))) = 0 Then Return False
        End With
        Return True
    End Function

#End Region

End Class
