' Keeps a catalogue of tables, fields and per-product SQL in three database tables
' (lasAG_CatTables, lasAG_CatFields, lasAG_CatSQL), refreshes it from Category.xml and each
' product's CategorySQL.xml, and reads it back as a csDtoCategoryList tree. ListGet first lets
' _DatabaseImportSyncCheck decide whether the file on disk is newer than the last recorded import;
' only then does it read the tree. The read builds the header groups, their descendants and each
' table's fields, then attaches the SQL rows. All these steps share one reader variable, and each
' new query closes the previous reader. The import clears the tables, writes tables and fields,
' then writes each product's SQL.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Data.OleDb
Imports Agora.Engine.csAlchemyConstants
Imports Agora.Engine.csEngineConstants

Public Class csDtoCategory
    ''' <summary>
    ''' Every database, debug, language and server call goes through this engine object, so
    ''' Initialize must run before any other member.
    ''' </summary>
    Private Engine As csEnginePublic
    ''' <summary>
    ''' Write time of Category.xml as this instance last saw it. An equal time on the next check
    ''' returns at once without touching the server record.
    ''' </summary>
    Private _LastCategoryImportDateTime As Date
    ''' <summary>
    ''' Bracketed codes, for example "[G1][T1][T2]", of every node placed in the tree during the
    ''' current read. It is reset for each read, and a code already present is skipped, so a parent
    ''' cycle or a repeated code cannot make the recursive read loop forever.
    ''' </summary>
    Private _PreventRecursiveLoop As String = ""
    Private _DevelopmentMode As Boolean

    ''' <summary>
    ''' Must be called before any other member; until then Engine is Nothing and every database step
    ''' fails.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngine As csEnginePublic)
        Engine = pEngine
    End Sub

    '''' <summary>
    '''' Add a new SQL statement (and of course custom option), substituting for a system statement.
    '''' </summary>
    '''' <param name="Item">Full TableItem listing.</param>
    '''' <returns>'True if successful.</returns>
    '''' <remarks>If return value is true then the new statement will be retrievable through _AlriVikQLGet.</remarks>
    Public Function UpdateSQL(ByRef Item As csDtoCategoryFentenoItem) As Boolean
        ' Passing AddNewRecord as False makes the update look for an existing row with the same
        ' product and table code. That row is updated in place, or a new one is inserted when
        ' there is none.
        Return _DatabaseProductSQLUpdate(Nothing, Item, False)
    End Function

    ''' <summary>
    ''' Get a list of SQL categories based on a certain Product Code.
    ''' </summary>
    Public Function ListGet(Optional ByVal ProductCode As String = "", Optional ByVal DevelopmentMode As Boolean = False) As csDtoCategoryList
        Dim CategoryList As New csDtoCategoryList
        Dim MyRecordset As IDataReader = Nothing

        ' The catalogue (lasAG_CatTables, lasAG_CatFields, lasAG_CatSQL) is read as the last import
        ' of Category.xml left it: the header groups, their tables, each table's fields, then the
        ' product's SQL. A list without items when it holds no header group; Nothing when reading
        ' it fails.
        _DevelopmentMode = DevelopmentMode
        Try
            ' This may delete and rewrite all three catalogue tables before anything is read, so
            ' the tree below reflects the current Category.xml.
            _DatabaseImportSyncCheck(ProductCode, DevelopmentMode)
            ' _TableRootGet replaces CategoryList through ByRef with a list of its own. False
            ' means no root group was read or the read failed, and that list is returned as it
            ' stands.
            If Not _TableRootGet(CategoryList, MyRecordset) Then Return CategoryList
            ' Fields are loaded after the whole tree exists, because _TableFieldsGet walks each
            ' root group down to its leaves.
            For Each Item As csDtoCategoryTableItem In CategoryList.Item
                _TableFieldsGet(Item, MyRecordset)
            Next
            ' SQL rows come last because each row is matched to a table by searching the complete
            ' tree.
            _AlriVikQLGet(CategoryList, MyRecordset, ProductCode)
            Return CategoryList
        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return Nothing
        Finally
            ' One reader serves every query above, and each new query closes the previous reader.
            ' This closes whichever one is still open, on success, on failure and on the early
            ' return.
            If MyRecordset IsNot Nothing Then MyRecordset.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads the fields of every table below (and including) a catalogue item, in display order.
    ''' </summary>
    Private Sub _TableFieldsGet(ByRef CategoryTableItem As csDtoCategoryTableItem, ByRef MyRecordset As IDataReader)
        ' Only table nodes carry fields; header groups are just walked through. Reopening the
        ' shared reader here is harmless because the caller's reading loop has already finished.
        If CategoryTableItem.Type = csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.IS_TABLE Then
            _DatabaseOpenRecordSet("SELECT * FROM lasAG_CatFields WHERE TableCode = ? ORDER BY DisplayOrder", MyRecordset, CategoryTableItem.Code)
            Do While MyRecordset.Read
                _FieldTransfer(CategoryTableItem.Fields.Add, MyRecordset)
            Loop
        End If
        ' A leaf node has no Item array, and recursion stops there.
        If CategoryTableItem.Item Is Nothing Then Exit Sub
        For Each Item As csDtoCategoryTableItem In CategoryTableItem.Item
            _TableFieldsGet(Item, MyRecordset)
        Next
    End Sub

    ''' <summary>
    ''' Creates the attribute, sets its value and appends it to the element. The function name
    ''' serves as the local variable holding the new attribute before it is returned.
    ''' </summary>
    Private Function _CreateAttributeString(ByRef Doc As XmlDocument, ByRef NodeElement As XmlElement, Code As String, Value As String) As XmlAttribute
        _CreateAttributeString = Doc.CreateAttribute(Code)
        _CreateAttributeString.Value = Value
        NodeElement.Attributes.Append(_CreateAttributeString)
        Return _CreateAttributeString
    End Function

    ''' <summary>
    ''' Save a copy of the XMLCategoryList for disk
    ''' </summary>
    Public Function GetFentenoXML(ByVal ProductCode As String, ByRef Doc As XmlDocument) As Boolean
        Try
            Dim fentenoCategoryList As csDtoCategoryList
            ' The caller's document is discarded; the freshly built one goes back through ByRef
            ' even when the export later fails.
            Doc = New XmlDocument()

            '***  Start the top of the XML file first
            Dim XMLElementTOP = Doc.CreateElement("Category")
            Doc.AppendChild(XMLElementTOP)
            Dim XMLElementSub = Doc.CreateElement("ProductCode")
            Call _CreateAttributeString(Doc, XMLElementSub, "Code", ProductCode)
            Call _CreateAttributeString(Doc, XMLElementSub, "Version", "1.000")
            ' The Compiled stamp is local machine time with second precision.
            Call _CreateAttributeString(Doc, XMLElementSub, "Compiled", Format(Now, "yyyy-MM-dd HH:mm:ss"))
            XMLElementTOP.AppendChild(XMLElementSub)

            '***   Handle the Tables tree
            Dim xmlTableList As XmlElement
            xmlTableList = Doc.CreateElement("Tables")
            XMLElementTOP.AppendChild(xmlTableList)

            ' The export reads through ListGet, so it can trigger a reimport of Category.xml
            ' first. If ListGet returns Nothing, the next line throws, and the Catch reports it
            ' and returns False.
            fentenoCategoryList = ListGet(ProductCode)
            Dim i As Integer
            Dim j As Integer
            ' Only the nodes directly under each root group are visited; deeper descendants are
            ' not exported.
            For i = 0 To fentenoCategoryList.Item.Length - 1
                For j = 0 To fentenoCategoryList.Item(i).Item.Length - 1
                    ' Empty slots in a category's item array are skipped. Every non-empty slot
                    ' must hold at least one fenteno, because only its first fenteno is exported.
                    If fentenoCategoryList.Item(i).Item(j) Is Nothing Then
                        Continue For
                    End If
                    Dim xmlTableItem As XmlElement = Doc.CreateElement("Item")
                    Dim xmlCombSQLItem As XmlElement
                    Dim xmlMiscItem As XmlElement

                    ' The Item's Code comes from the first SQL entry's TableCode, not from the
                    ' node's own Code. Those two match only because _AlriVikQLGet attaches entries
                    ' by table code.
                    Call _CreateAttributeString(Doc, xmlTableItem, "Code", fentenoCategoryList.Item(i).Item(j).Alrivik.Item(0).TableCode)
                    Dim xmlAlriVikQL As XmlElement = Doc.CreateElement("SeedSQL")
                    ' The text given to CreateCDataSection is overwritten by the Value set next.
                    ' Keeping the SQL in CDATA lets characters such as < and & stay unescaped.
                    Dim cDataFenteno As XmlCDataSection = Doc.CreateCDataSection("SeedSQL")
                    cDataFenteno.Value = fentenoCategoryList.Item(i).Item(j).Alrivik.Item(0).SeedSQL
                    xmlAlriVikQL.AppendChild(cDataFenteno)
                    xmlTableItem.AppendChild(xmlAlriVikQL)

                    xmlCombSQLItem = Doc.CreateElement("CombinationSQL")
                    Dim cDataCombSQL As XmlCDataSection = Doc.CreateCDataSection("CombinationSQL")
                    cDataCombSQL.Value = fentenoCategoryList.Item(i).Item(j).Alrivik.Item(0).CombinationSQL
                    xmlCombSQLItem.AppendChild(cDataCombSQL)
                    xmlTableItem.AppendChild(xmlCombSQLItem)

                    ' Misc is written empty; the import later reads its Value inside a Try and
                    ' ignores failure.
                    xmlMiscItem = Doc.CreateElement("Misc")
                    xmlTableItem.AppendChild(xmlMiscItem)

                    xmlTableList.AppendChild(xmlTableItem)
                Next j
            Next i


            Doc.Save("C:\Test.xml")
            Return True
        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DBNull gives "". Other values are right-trimmed only, so "  Code  " becomes "  Code".
    ''' </summary>
    Private Function _GetStringValue(ByRef MyRecordset As IDataReader, ByVal FieldName As String) As String
        Dim buffer As String

        If IsDBNull(MyRecordset.Item(FieldName)) Then
            Return ""
        End If

        buffer = RTrim(MyRecordset.Item(FieldName))
        ' A stored value starting with "@" is treated as a message key and comes back translated.
        ' Every text column read through this helper gets that treatment.
        If Left(buffer, 1) = "@" Then
            buffer = Engine.Language.TransMesPlus(buffer)   '08/08/07  Route calls through Language object
        End If

        Return buffer
    End Function

    ''' <summary>
    ''' DBNull reads as 0. Any other value is converted to Double implicitly, which Option Strict
    ''' Off allows; a non-numeric value throws.
    ''' </summary>
    Private Function _GetNumericValue(ByRef MyRecordset As IDataReader, ByVal FieldName As String) As Double
        If IsDBNull(MyRecordset.Item(FieldName)) Then
            Return 0
        End If

        Return MyRecordset.Item(FieldName)
    End Function

    ''' <summary>
    ''' Flags are stored as integers by the import (1 or 0). Any nonzero value reads True, and
    ''' DBNull reads False.
    ''' </summary>
    Private Function _GetBooleanValue(ByRef MyRecordset As IDataReader, ByVal FieldName As String) As Boolean
        If IsDBNull(MyRecordset.Item(FieldName)) Then
            Return False
        End If

        If MyRecordset.Item(FieldName) <> 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' A DBNull date reads as the current time, so an SQL row without a Modified value looks
    ''' freshly modified on every read.
    ''' </summary>
    Private Function _GetDateValue(ByRef MyRecordset As IDataReader, ByVal FieldName As String) As Date
        If IsDBNull(MyRecordset.Item(FieldName)) Then
            Return Now()
        End If

        Return MyRecordset.Item(FieldName)
    End Function

    ''' <summary>
    ''' The node starts as a header. Only the exact, case-sensitive text "Table" turns it into a
    ''' table; "Group", blank or any other value leaves it a header. The import stores exactly
    ''' "Table" or "Group".
    ''' </summary>
    Private Sub _TableTransfer(ByRef xCategoryTableItem As csDtoCategoryTableItem, ByRef MyRecordset As IDataReader)
        xCategoryTableItem.Type = csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.IS_HEADER
        Dim buffer As String = _GetStringValue(MyRecordset, "NodeType")
        If buffer = "Table" Then xCategoryTableItem.Type = csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.IS_TABLE
        If buffer = "Group" Then xCategoryTableItem.Type = csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.IS_HEADER

        xCategoryTableItem.Code = _GetStringValue(MyRecordset, "TableCode")
        xCategoryTableItem.CodeUser = _GetStringValue(MyRecordset, "TableCodeUser")
        xCategoryTableItem.Description = _GetStringValue(MyRecordset, "Description")
        xCategoryTableItem.Explanation = _GetStringValue(MyRecordset, "Explanation")
        xCategoryTableItem.IsHidden = _GetBooleanValue(MyRecordset, "IsHidden")
        xCategoryTableItem.IsFact = _GetBooleanValue(MyRecordset, "IsFact")
        xCategoryTableItem.IsDimension = _GetBooleanValue(MyRecordset, "IsDimension")

        xCategoryTableItem.DimensionCategory = _GetStringValue(MyRecordset, "DimensionCat")
        xCategoryTableItem.FactCategory = _GetStringValue(MyRecordset, "FactCat")
        ' The Misc column feeds the item's Attributes property.
        xCategoryTableItem.Attributes = _GetStringValue(MyRecordset, "Misc")
    End Sub

    ''' <summary>
    ''' Roots are Group rows whose ParentTableCode is blank or NULL, in DisplayOrder. Each root's
    ''' descendants are then loaded depth-first.
    ''' </summary>
    Private Function _TableRootGet(ByRef CategoryList As csDtoCategoryList, ByRef MyRecordset As IDataReader) As Boolean
        Dim CategoryTableItem As New csDtoCategoryTableItem
        Dim SQLcmd As String = ""

        Try
            CategoryList = New csDtoCategoryList
            ' Cleared for each read, so codes from an earlier ListGet call do not hide nodes now.
            _PreventRecursiveLoop = ""
            SQLcmd = "SELECT * FROM lasAG_CatTables" & _
                                " WHERE NodeType='Group' AND (RTRIM(ParentTableCode)='' OR ParentTableCode IS NULL)" & _
                                " ORDER BY DisplayOrder"
            _DatabaseOpenRecordSet(SQLcmd, MyRecordset)

            Do While MyRecordset.Read
                CategoryTableItem = CategoryList.Add
                _TableTransfer(CategoryTableItem, MyRecordset)
                ' Root codes are recorded so that no root can reappear lower in the tree as
                ' somebody's child.
                _PreventRecursiveLoop = _PreventRecursiveLoop & "[" & CategoryTableItem.Code & "]"
            Loop

            ' When no root row was added, the list's Item is Nothing and there is nothing to
            ' descend into.
            If CategoryList.Item Is Nothing Then Return False

            Dim i As Integer
            ' Children are loaded only after the root query has been read to the end, because each
            ' _TableChildrenGet call reopens the same shared reader.
            For i = 0 To CategoryList.Item.Length - 1
                _TableChildrenGet(CategoryList.Item(i), MyRecordset)
            Next

            Return True
        Catch ex As Exception
            ' Any failure here is silent. ListGet then returns the list as far as it was built,
            ' without fields or SQL.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds every row naming this node as its parent, in DisplayOrder, then recurses into each
    ''' added child. All reading for one level is finished before the next level reopens the shared
    ''' reader.
    ''' </summary>
    Private Sub _TableChildrenGet(ByRef ParentCategoryTableItem As csDtoCategoryTableItem, ByRef MyRecordset As IDataReader)
        Dim CategoryTableItem As New csDtoCategoryTableItem
        Dim SQLcmd As String

        ' A blank code is not queried. ParentTableCode='' would match root rows and attach them
        ' again under this node.
        If Trim(ParentCategoryTableItem.Code) = "" Then Exit Sub

        ' The parent code is quoted with _PQuote and placed directly in the SQL text rather than
        ' passed as a parameter.
        SQLcmd = "SELECT * FROM  lasAG_CatTables" & _
                        " WHERE  ParentTableCode='" & _PQuote(ParentCategoryTableItem.Code) & "'" & _
                        " ORDER BY DisplayOrder"
        _DatabaseOpenRecordSet(SQLcmd, MyRecordset)

        Do While MyRecordset.Read
            Dim NextTableCode As String = _GetStringValue(MyRecordset, "TableCode")

            ' Skips a code already in the tree. For example, if T1 has parent T2 and T2 has parent
            ' T1, the second visit finds "[T1]" and stops the cycle. It also means a table listed
            ' under two parents appears only under the first one reached.
            If InStr(_PreventRecursiveLoop, "[" & NextTableCode & "]") Then
                'This is bad, but we don't want to pass back an error at this point
                Continue Do
            End If
            CategoryTableItem = ParentCategoryTableItem.Add
            _TableTransfer(CategoryTableItem, MyRecordset)
            ' The code is recorded as soon as the row is added, so a later sibling with the same
            ' code is skipped too.
            _PreventRecursiveLoop = _PreventRecursiveLoop & "[" & NextTableCode & "]"
        Loop

        If ParentCategoryTableItem.Item Is Nothing Then Exit Sub

        Dim i As Integer
        ' Depth-first recursion starts only after the loop above, because each nested call closes
        ' and reopens the shared reader.
        For i = 0 To ParentCategoryTableItem.Item.Length - 1
            _TableChildrenGet(ParentCategoryTableItem.Item(i), MyRecordset)
        Next
    End Sub

    ''' <summary>
    ''' Depth-first search below one node. Only table nodes are compared, by exact and
    ''' case-sensitive code; header groups are searched through but never returned. The first match
    ''' in display order wins, and Nothing means no table carries the code. The node passed in must
    ''' have a non-Nothing Item array.
    ''' </summary>
    Public Function _TableChildrenFind(ByRef CategoryTableItem As csDtoCategoryTableItem, ByVal TableCode As String) As csDtoCategoryTableItem
        Dim i As Integer
        For i = 0 To CategoryTableItem.Item.Length - 1
            Select Case CategoryTableItem.Item(i).Type
                Case csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.IS_TABLE
                    If CategoryTableItem.Item(i).Code = TableCode Then
                        Return CategoryTableItem.Item(i)
                    End If
            End Select
            ' A child's subtree is searched only when it has children, which keeps the
            ' precondition of the recursive call.
            If CategoryTableItem.Item(i).Item Is Nothing = False Then
                Dim returnValue As csDtoCategoryTableItem
                returnValue = _TableChildrenFind(CategoryTableItem.Item(i), TableCode)
                If returnValue Is Nothing = False Then Return returnValue
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies one lasAG_CatFields row into a field item and maps the free-text DataType onto the
    ''' engine's field type.
    ''' </summary>
    Private Sub _FieldTransfer(ByRef xCategoryFieldItem As csDtoCategoryFieldItem, ByRef MyRecordset As IDataReader)

        xCategoryFieldItem.CodePath = _GetStringValue(MyRecordset, "CodePath")
        xCategoryFieldItem.Code = _GetStringValue(MyRecordset, "FieldCode")

        ' The stored type is upper-cased before matching. For example "nvarchar" becomes
        ' IS_STRING, "Long" becomes IS_LONG, "DATETIME_S" becomes IS_DATETIME_SEC, and a blank or
        ' unknown type falls back to IS_STRING.
        Select Case UCase(_GetStringValue(MyRecordset, "DataType"))
            Case "STRING", "CHAR", "VARCHAR", "NCHAR", "NVARCHAR", "VARCHAR2"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
            Case "CURRENCY"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY
            Case "PERIOD"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
            Case "NUMBER", "DOUBLE", "NUM", "SINGLE"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
            Case "INTEGER", "LONG"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
            Case "DATE"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
            Case "DATETIME"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME
            Case "DATETIME_S"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
            Case "TIME"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME
            Case "TIME_S", "TIME_SEC"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
            Case "PERCENT"
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
            Case Else
                xCategoryFieldItem.DataType = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
        End Select

        xCategoryFieldItem.TableCode = _GetStringValue(MyRecordset, "TableCode")
        xCategoryFieldItem.Description = _GetStringValue(MyRecordset, "Description")
        xCategoryFieldItem.Explanation = _GetStringValue(MyRecordset, "Explanation")

        ' A DBNull Length reads as 0 through _GetNumericValue.
        xCategoryFieldItem.Length = _GetNumericValue(MyRecordset, "Length")
        xCategoryFieldItem.OptionalValue = _GetBooleanValue(MyRecordset, "IsOptional")
        'Slight problems here. Earlier VB6 version of Category.mdb used a Memo field for DefaultValue,
        'which can skew up the numbers for us. Also, we are now getting some dates here, which we 
        'should probably peel off and handle as a DATE value sometime. For now we can keep the string
        'values (after all, they could be a formula) and downstream code will quote them as required.

        xCategoryFieldItem.DefaultValueString = _GetStringValue(MyRecordset, "DefaultValue")
        xCategoryFieldItem.Validate = _GetStringValue(MyRecordset, "Validation")
        xCategoryFieldItem.ValidateMessage = _GetStringValue(MyRecordset, "ValidationMessage")

    End Sub

    ''' <summary>
    ''' Searches the whole tree for a table node with this exact code: each root first, then its
    ''' subtree through _TableChildrenFind. It returns Nothing when no table matches, and the list
    ''' must hold items. _AlriVikQLGet calls this once for each SQL row, so each row costs a tree
    ''' walk.
    ''' </summary>
    Public Function _TableFind(ByRef CategoryList As csDtoCategoryList, ByVal TableCode As String) As csDtoCategoryTableItem
        Dim i As Integer
        For i = 0 To CategoryList.Item.Length - 1
            Select Case CategoryList.Item(i).Type
                Case csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.IS_TABLE
                    If CategoryList.Item(i).Code = TableCode Then
                        Return CategoryList.Item(i)
                    End If
            End Select
            If CategoryList.Item(i).Item Is Nothing = False Then
                Dim returnValue As csDtoCategoryTableItem
                returnValue = _TableChildrenFind(CategoryList.Item(i), TableCode)
                If returnValue Is Nothing = False Then Return returnValue
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the text between the first StartTag and the first EndTag after it, or "" if either
    ''' tag is missing. Example: for "&lt;SeedSQL&gt;abc&lt;/SeedSQL&gt;", the start tag is at 1 and
    ''' is 9 long, the end tag is found at 13, and Mid(Buffer, 10, 13 - 1 - 9) gives "abc".
    ''' </summary>
    Public Function _GetTagsBetween(ByRef Buffer As String, ByRef StartTag As String, ByRef EndTag As String) As String
        Dim StartLocation As Integer
        Dim EndLocation As Integer
        _GetTagsBetween = ""

        StartLocation = InStr(Buffer, StartTag)
        If StartLocation = 0 Then Exit Function

        ' The search for the end tag starts just past the start tag, so an end tag placed before
        ' the start tag is not matched.
        EndLocation = InStr(StartLocation + Len(StartTag), Buffer, EndTag)
        If EndLocation = 0 Then Return ""

        Return Mid(Buffer, StartLocation + Len(StartTag), EndLocation - StartLocation - Len(StartTag))
    End Function

    ''' <summary>
    ''' Reads lasAG_CatSQL, for one product or for all, and attaches each row to the matching table
    ''' node as a new entry in its Alrivik collection.
    ''' </summary>
    Private Sub _AlriVikQLGet(ByRef xCategoryList As csDtoCategoryList, ByRef MyRecordset As IDataReader, Optional ByVal ProductCode As String = "")
        Dim CategoryTableItem As New csDtoCategoryTableItem

        Try
            Dim SQLcmd As String = "SELECT * FROM lasAG_CatSQL " & vbLf

            'When UniqueCode is going to be used (assuming we do use it at some point in the future,
            '       then we should take advantage of it being an index and order on that instead of ordering on the
            '       combined ProductCode and TableCode fields.

            If ProductCode <> "" Then SQLcmd &= "WHERE ProductCode ='" & _PQuote(ProductCode) & "' " & vbLf
            ' Alrivik are attached to each table in ProductCode order.
            SQLcmd &= "ORDER BY ProductCode,TableCode"
            _DatabaseOpenRecordSet(SQLcmd, MyRecordset)

            Do While MyRecordset.Read
                Dim FentenoProductCode As String
                Dim FentenoTableCode As String
                Dim AlriVikQL As String
                Dim CategoryFentenoItem As csDtoCategoryFentenoItem

                FentenoProductCode = _GetStringValue(MyRecordset, "ProductCode")
                FentenoTableCode = _GetStringValue(MyRecordset, "TableCode")
                ' The row's table is looked up across the whole tree, not just one group.
                CategoryTableItem = _TableFind(xCategoryList, FentenoTableCode)

                ' A row is dropped when its table is not a table node in the tree or its product
                ' code is blank. Rows for header groups or for codes missing from Category.xml are
                ' therefore never returned.
                If CategoryTableItem Is Nothing Or FentenoProductCode = "" Then Continue Do

                CategoryFentenoItem = CategoryTableItem.Alrivik.Add()
                ' The product code is upper-cased, so rows saved under "ab" and "AB" both report
                ' "AB".
                CategoryFentenoItem.ProductCode = FentenoProductCode.ToUpper
                CategoryFentenoItem.TableCode = _GetStringValue(MyRecordset, "TableCode")

                ' The key is product and table joined by a slash, for example "AB/T1", the same
                ' shape the import writes.
                CategoryFentenoItem.UniqueCode = CategoryFentenoItem.ProductCode & "/" & CategoryFentenoItem.TableCode

                ' A single SeedSQL column holds both texts, wrapped in the tags that
                ' _DatabaseProductSQLUpdate writes. A missing tag yields "" for that part.
                AlriVikQL = _GetStringValue(MyRecordset, "SeedSQL")
                CategoryFentenoItem.SeedSQL = _GetTagsBetween(AlriVikQL, "<SeedSQL>", "</SeedSQL>")
                CategoryFentenoItem.CombinationSQL = _GetTagsBetween(AlriVikQL, "<CombSQL>", "</CombSQL>")
                CategoryFentenoItem.Version = _GetStringValue(MyRecordset, "Version")
                CategoryFentenoItem.Customised = _GetBooleanValue(MyRecordset, "Customized")
                CategoryFentenoItem.ModifiedDate = _GetDateValue(MyRecordset, "Modified")
            Loop

        Catch ex As Exception
            ' A failure only shows a warning. Tables keep the SQL entries attached before it, and
            ' ListGet still returns the list.
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a reader on the primary connection for SQL with ? parameters, the values in order;
    ''' the reader passed in is closed first.
    ''' </summary>
    Private Function _DatabaseOpenRecordSet(ByVal SQLcmd As String, ByRef MyRecordset As IDataReader, ByVal ParamArray Values() As Object) As Boolean
        ' The caller's reader is closed and replaced through ByRef, so one variable can be reused
        ' for query after query. A caller still reading the old reader would lose it.
        If MyRecordset IsNot Nothing Then MyRecordset.Close()
        MyRecordset = Nothing
        MyRecordset = _DatabaseCommand(SQLcmd, Values).ExecuteReader()
        Return False
    End Function

    ''' <summary>
    ''' Runs a statement on the primary connection. With SuppressErrors, a failure is swallowed; the
    ''' DROP and DELETE statements use that so a missing table does not stop the sequence.
    ''' </summary>
    Private Function _DatabaseExecute(ByVal SQLcmd As String, Optional ByVal SuppressErrors As Boolean = False) As Boolean

        Try
            Engine.Connection.ExecutePrimary(SQLcmd, False)
            Return False
        Catch ex As Exception
            ' Without SuppressErrors the exception goes back to the caller. _DatabaseCreate and
            ' the import rely on this to stop at the first failing statement.
            If SuppressErrors = False Then
                Throw ex
            End If
            Return False
        End Try
    End Function


    ''' <summary>
    ''' A cursor on the table's columns, without rows (an import's rows are written by parameter
    ''' SQL); it fails when the table is missing.
    ''' </summary>
    Private Function _DatabaseGetUpdateableRecordSet(ByVal TableName As String) As IDataReader
        ' The reader is opened through _DatabaseOpenRecordSet starting from Nothing, so no earlier
        ' reader is closed by this call.
        Dim MyRecordset As IDataReader = Nothing
        ' The always-false WHERE returns no rows while still checking that the table exists and
        ' can be queried.
        _DatabaseOpenRecordSet("SELECT * FROM " & TableName & " WHERE 1 = 0", MyRecordset)
        MyRecordset.Read()
        Return MyRecordset
    End Function

    ''' <summary>
    ''' Rewrites type names in CREATE TABLE text for Access and Oracle. Any other engine gets the
    ''' statement unchanged.
    ''' </summary>
    Private Sub _DatabaseSQLGroom(ByVal DatabaseType As LS_CONNECTION, ByRef Buffer As String)

        Select Case DatabaseType
            Case LS_CONNECTION.IS_ACCESS
                Buffer = Replace(Buffer, "nText", "Memo")
            ' For Oracle, "nvarchar(200)" becomes "varchar2(200)", "ntext" becomes "long" and
            ' "datetime" becomes "date". Plain varchar columns are left as they are.
            Case LS_CONNECTION.IS_ORACLE
                'Problem with nvarchar
                Buffer = Replace(Buffer, "nvarchar", "varchar2")
                Buffer = Replace(Buffer, "ntext", "long")
                Buffer = Replace(Buffer, "datetime", "date")
        End Select
    End Sub

    ''' <summary>
    ''' Create a Category Database. Current implementation is for Access, but can be broadened out easily, as 
    ''' implementation is fully handled by ExeccutePrimary() et al.
    ''' </summary>
    Private Function _DatabaseCreate() As Boolean
        ' Drops and recreates the three catalogue tables with their indexes; every existing row is
        ' lost. It returns False, with the failing SQL in the warning, at the first statement that
        ' fails.
        Dim SQLcmd As String = ""
        Dim ConnectionType As LS_CONNECTION

        Try
            ' The engine type is read once and used to groom each CREATE TABLE statement. The
            ' CREATE INDEX statements are sent as written.
            ConnectionType = Engine.Connection.GetEnginePrimary

            ' A missing table makes the DROP fail; that error is suppressed so creation can go on.
            SQLcmd = "DROP TABLE lasAG_CatTables"
            _DatabaseExecute(SQLcmd, True)

            SQLcmd = "CREATE TABLE lasAG_CatTables (" & vbLf & _
                    "TableCode varchar(20) NOT NULL," & vbLf & _
                    "TableCodeUser varchar(20) NOT NULL," & vbLf & _
                    "ParentTableCode varchar(20)," & vbLf & _
                    "NodeType varchar(20) NOT NULL," & vbLf & _
                    "DisplayOrder integer," & vbLf & _
                    "IsHidden integer," & vbLf & _
                    "IsFact integer," & vbLf & _
                    "IsDimension integer," & vbLf & _
                    "DimensionCat varchar(30), " & vbLf & _
                    "FactCat varchar(30), " & vbLf & _
                    "Description nvarchar(200), " & vbLf & _
                    "Explanation nvarchar(200), " & vbLf & _
                    "Misc varchar(200), " & vbLf & _
                    "Other1 varchar(100), " & vbLf & _
                    "Other2 integer" & vbLf & _
                    ")"
            ' Grooming runs before execution so the column types suit the primary engine.
            _DatabaseSQLGroom(ConnectionType, SQLcmd)
            _DatabaseExecute(SQLcmd)

            ' Indexes follow the reading patterns: by TableCode and DisplayOrder, and by parent
            ' code and DisplayOrder for the child query.
            SQLcmd = "CREATE INDEX lasAG_CatTables_Index1 " & _
                    "ON lasAG_CatTables (TableCode ,DisplayOrder )"
            _DatabaseExecute(SQLcmd)

            SQLcmd = "CREATE INDEX lasAG_CatTables_Index2 " & _
                    "ON lasAG_CatTables (ParentTableCode ,DisplayOrder )"
            _DatabaseExecute(SQLcmd)

            SQLcmd = "DROP TABLE lasAG_CatFields"
            _DatabaseExecute(SQLcmd, True)

            SQLcmd = "CREATE TABLE lasAG_CatFields ( " & vbLf & _
                    "CodePath varchar(60) NOT NULL," & vbLf & _
                    "TableCode varchar(20) NOT NULL," & vbLf & _
                    "FieldCode varchar(20) NOT NULL," & vbLf & _
                    "DisplayOrder integer," & vbLf & _
                    "DataType varchar(20)," & vbLf & _
                    "Length float," & vbLf & _
                    "Category varchar(30)," & vbLf & _
                    "Category2 integer," & vbLf & _
                    "IsOptional integer," & vbLf & _
                    "Attributes varchar(200)," & vbLf & _
                    "Description nvarchar(200)," & vbLf & _
                    "DefaultValue nvarchar(100)," & vbLf & _
                    "Validation nvarchar(255)," & vbLf & _
                    "ValidationMessage nvarchar(100) ," & vbLf & _
                    "Explanation nvarchar(200)," & vbLf & _
                    "Other1 varchar(100)," & vbLf & _
                    "Other2 integer," & vbLf & _
                    "Other3 float" & vbLf & _
                    ")"
            _DatabaseSQLGroom(ConnectionType, SQLcmd)
            _DatabaseExecute(SQLcmd)

            'Note that we create only a partial index here. Oracle is unable to handle indexes over 
            'the specified threshold. Atm this is probably an index on the TableCode field, but no harm maintaining this
            'until we go over the specifications documenting this change - see notes in CategoryRestore.
            SQLcmd = "CREATE INDEX lasAG_CatFields_Index1 " & _
                    "ON lasAG_CatFields (CodePath )"
            _DatabaseExecute(SQLcmd)

            SQLcmd = "CREATE INDEX lasAG_CatFields_Index2 " & _
                    "ON lasAG_CatFields (TableCode,DisplayOrder)"
            _DatabaseExecute(SQLcmd)

            SQLcmd = "DROP TABLE lasAG_CatSQL"
            _DatabaseExecute(SQLcmd, True)

            SQLcmd = "CREATE TABLE lasAG_CatSQL (" & vbLf & _
                    "UniqueCode varchar(40)," & vbLf & _
                    "ProductCode varchar(20)," & vbLf & _
                    "TableCode varchar(20) ," & vbLf & _
                    "Version varchar(15) ," & vbLf & _
                    "Customized integer," & vbLf & _
                    "Modified datetime," & vbLf & _
                    "SeedSQL ntext," & vbLf & _
                    "Attributes varchar(200)," & vbLf & _
                    "Other1 varchar(100)," & vbLf & _
                    "Other2 varchar(20)," & vbLf & _
                    "Other3 integer," & vbLf & _
                    "Other4 float" & vbLf & _
                    ")"
            _DatabaseSQLGroom(ConnectionType, SQLcmd)
            _DatabaseExecute(SQLcmd)

            SQLcmd = "CREATE INDEX lasAG_CatSQL_Index1 " & _
                    "ON lasAG_CatSQL (UniqueCode)"
            _DatabaseExecute(SQLcmd)

            SQLcmd = "CREATE INDEX lasAG_CatSQL_Index2 " & _
                    "ON lasAG_CatSQL (ProductCode,TableCode)"
            _DatabaseExecute(SQLcmd)

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & SQLcmd)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Quotes a value for the primary connection. It is used where a code is concatenated into SQL
    ''' text instead of passed as a parameter.
    ''' </summary>
    Private Function _PQuote(ByVal Value As String) As String
        Return Engine.Connection.Quote(Engine.Connection.GetIndexPrimary(), Value, False)
    End Function


    ''' <summary>
    ''' Strips spaces, tabs, carriage returns and line feeds from both ends, keeping any inside.
    ''' Example: " {CR}{LF} SELECT 1{TAB}" becomes "SELECT 1", while a line break between two
    ''' statements is kept.
    ''' </summary>
    Private Function _GroomSpaces(ByVal Value As String) As String
        Dim Buffer As String
        Dim i As Integer
        Dim Hold As String

        ' VB Trim removes spaces only, so control characters at the ends survive this first pass.
        Buffer = Trim(Value)
        If Buffer = "" Then Return ""

        ' Leading control characters and spaces are overwritten with spaces in place, stopping at
        ' the first other character. The final Trim then removes them.
        For i = 1 To Len(Buffer)
            Hold = Mid(Buffer, i, 1)
            If Hold = vbCr Or Hold = vbLf Or Hold = vbTab Or Hold = " " Then
                Mid(Buffer, i, 1) = Space(1)
            Else
                Exit For
            End If
        Next

        ' The same treatment from the end backwards.
        For i = Len(Buffer) To 1 Step -1
            Hold = Mid(Buffer, i, 1)
            If Hold = vbCr Or Hold = vbLf Or Hold = vbTab Or Hold = " " Then
                Mid(Buffer, i, 1) = Space(1)
            Else
                Exit For
            End If
        Next

        Return Trim(Buffer)
    End Function


    ''' <summary>
    ''' Writes one field of a table in Category.xml to lasAG_CatFields, as _FieldTransfer reads it
    ''' back: the element's Code attribute is the FieldCode (CodePath "TABLE.FIELD"), and its
    ''' DataType, Length, IsOptional, Description, Explanation, DefaultValue, Validation and
    ''' ValidationMessage attributes, where given, the columns of those names. A field code seen
    ''' before in the same table is skipped, so the first occurrence wins. FieldRs is the import's
    ''' cursor on the table; the values go in as parameters.
    ''' </summary>
    Private Function _DatabaseImportFields(ByRef FieldItem As XmlNode, ByVal DisplayOrder As Integer, ByVal TableCode As String, ByRef FieldRs As IDataReader, ByRef FieldCodeList As String) As Boolean
        Dim FieldCode As String = ""
        Try
            ' Comments, whitespace and other non-element children are passed over as success. The
            ' caller still counts them in DisplayOrder, so stored orders can have gaps.
            If FieldItem.NodeType <> XmlNodeType.Element Then Return True
            Dim Field As XmlElement = FieldItem

            ' A missing Code attribute throws here, and the field is skipped with a warning.
            FieldCode = _GroomSpaces(FieldItem.Attributes("Code").Value)
            ' The list is tab-delimited, for example "{TAB}ID{TAB}{TAB}NAME{TAB}". The delimiters
            ' prevent a partial match, so "ID" does not match inside "PID".
            If InStr(FieldCodeList, vbTab & FieldCode & vbTab) Then Return False
            FieldCodeList &= vbTab & FieldCode & vbTab

            ' CodePath joins table and field, for example "T1.ID". Length goes through Val, so
            ' "12abc" stores 12 and a missing or non-numeric length stores 0. IsOptional is stored
            ' as 1 or 0 according to IsYes.
            _DatabaseCommand("INSERT INTO lasAG_CatFields (CodePath, TableCode, FieldCode, DisplayOrder, DataType, Length, IsOptional, Description, Explanation, DefaultValue, Validation, ValidationMessage)" &
                             " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                             TableCode & "." & FieldCode, TableCode, FieldCode, DisplayOrder,
                             _GroomSpaces(Field.GetAttribute("DataType")),
                             Val(Field.GetAttribute("Length")),
                             If(Engine.EngineBase.IsYes(Field.GetAttribute("IsOptional")), 1, 0),
                             _GroomSpaces(Field.GetAttribute("Description")),
                             _GroomSpaces(Field.GetAttribute("Explanation")),
                             _GroomSpaces(Field.GetAttribute("DefaultValue")),
                             _GroomSpaces(Field.GetAttribute("Validation")),
                             _GroomSpaces(Field.GetAttribute("ValidationMessage"))).ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & "TableCode=" & TableCode & vbLf & "FieldCode=" & FieldCode)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one Tables child of Category.xml to lasAG_CatTables, then its Fields children to
    ''' lasAG_CatFields. Field display order restarts at 1 for each table. Code, ParentCode and
    ''' NodeType attributes are required; a missing one throws, and the table is skipped with a
    ''' warning.
    ''' </summary>
    Private Function _DatabaseImportTable(ByRef TableItem As XmlNode,
                                          ByVal DisplayOrder As Integer,
                                          ByRef TableRs As IDataReader,
                                          ByRef FieldRs As IDataReader,
                                          ByRef TableCodeList As String) As Boolean
        Dim Buffer As String = ""
        Dim TableCode As String = ""
        Dim MemoCodeName As String = ""
        Dim TableCodeParent As String = ""
        Dim TableNodeType As String = ""
        Dim TableCodeUser As String = ""
        Dim Version As String = ""
        Dim NodeType As String = ""
        Dim FieldDisplayOrder As Integer

        Try

            If TableItem.NodeType <> XmlNodeType.Element Then Return True

            ' The table code gets Trim, not _GroomSpaces, so a tab or line break at its ends is
            ' kept.
            TableCode = Trim(TableItem.Attributes("Code").Value)
            If TableCodeList <> "" Then
                ' A table code already imported is skipped together with its fields, so the first
                ' occurrence in the file wins.
                If InStr(TableCodeList, vbTab & TableCode & vbTab) Then
                    Return False
                End If
            End If
            TableCodeList &= vbTab & TableCode & vbTab

            ' A blank ParentCode makes a Group a root for _TableRootGet.
            TableCodeParent = _GroomSpaces(TableItem.Attributes("ParentCode").Value)
            ' Matching is case-insensitive. Anything other than TABLE is stored as "Group", the
            ' exact spellings that _TableTransfer compares against.
            NodeType = Trim(TableItem.Attributes("NodeType").Value).ToUpper
            If NodeType = "TABLE" Then
                TableNodeType = "Table"
            ElseIf NodeType = "GROUP" Then
                TableNodeType = "Group"
            Else
                TableNodeType = "Group"
            End If

            ' The other columns come from attributes of the same names (CodeUser for TableCodeUser),
            ' each optional: a missing one is stored blank, or 0 for a flag.
            Dim Table As XmlElement = TableItem
            TableCodeUser = _GroomSpaces(Table.GetAttribute("CodeUser"))
            ' A failed insert is only reported, and the table's fields are still imported, so
            ' fields can exist without their table row.
            Try
                _DatabaseCommand("INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, IsHidden, IsFact, IsDimension, DimensionCat, FactCat, Description, Explanation, Misc)" &
                                 " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                 TableCode, TableCodeUser, TableCodeParent, TableNodeType, DisplayOrder,
                                 If(Engine.EngineBase.IsYes(Table.GetAttribute("IsHidden")), 1, 0),
                                 If(Engine.EngineBase.IsYes(Table.GetAttribute("IsFact")), 1, 0),
                                 If(Engine.EngineBase.IsYes(Table.GetAttribute("IsDimension")), 1, 0),
                                 _GroomSpaces(Table.GetAttribute("DimensionCat")),
                                 _GroomSpaces(Table.GetAttribute("FactCat")),
                                 _GroomSpaces(Table.GetAttribute("Description")),
                                 _GroomSpaces(Table.GetAttribute("Explanation")),
                                 _GroomSpaces(Table.GetAttribute("Misc"))).ExecuteNonQuery()
            Catch ex As Exception
                Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & "TableCode=" & TableCode)
            End Try

            ' Fields are optional. Buffer starts empty for each table, so duplicate field codes
            ' are caught only within the same table.
            Dim FieldNode As XmlElement = TableItem.Item("Fields")
            If FieldNode Is Nothing = False Then
                Dim FieldItem As XmlNode
                For Each FieldItem In FieldNode
                    FieldDisplayOrder += 1
                    ' A rejected or failing field does not stop the remaining fields.
                    _DatabaseImportFields(FieldItem, FieldDisplayOrder, TableCode, FieldRs, Buffer)
                Next FieldItem
            End If
            Return True

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & "TableCode=" & TableCode)
        End Try
    End Function

    ''' <summary>
    ''' The master file lives in an LsAlchemy folder under the engine's Jet database path.
    ''' </summary>
    Public Function _GetMasterCategoryFileName() As String
        Return Engine.System.JetDatabasePath & "\LsAlchemy\Category.xml"
    End Function

    ''' <summary>
    ''' Decides whether Category.xml must be reimported: the file exists, its write time differs
    ''' from this instance's last view, and it is newer than the import time recorded on the server
    ''' under AG_LAST_CATEGORY_IMPORT. Only then is the server record updated and the import run,
    ''' with DevelopmentMode passed as the flag for clearing customized SQL.
    ''' </summary>
    Public Function _DatabaseImportSyncCheck(ByVal ProductCode As String, ByVal DevelopmentMode As Boolean) As Boolean
        Dim LastImportTimestamp As Date
        Dim FileName As String = _GetMasterCategoryFileName()
        Dim SyncId As String = "AG_LAST_CATEGORY_IMPORT"

        Try

            '***   If the file doesn't exist then we do not need to do anything
            If My.Computer.FileSystem.FileExists(FileName) = False Then Return True
            Dim FileLastModifiedTimestamp As FileInfo = My.Computer.FileSystem.GetFileInfo(FileName)

            '***   If we were the last guy who wrote out the file, then we can avoid
            '***   reimporting it right away
            If _LastCategoryImportDateTime = FileLastModifiedTimestamp.LastWriteTime Then Return False

            ' The time is remembered before the server check, so a later call with the file
            ' unchanged returns early even when this call decides not to import.
            _LastCategoryImportDateTime = FileLastModifiedTimestamp.LastWriteTime

            '***   Check if someone else has already done this import based
            '***   on the AGCOM Server Sync lookup
            If Engine.Server.Find(SyncId) = False Then
                LastImportTimestamp = Engine.Library.ConvDate(Engine.Server.Data1)
            End If
            ' Both times are formatted as fixed-width digits, so string order matches time order.
            ' Differences below one second are ignored, and a file no newer than the recorded
            ' import is skipped.
            If Format(_LastCategoryImportDateTime, "yyyyMMddHHmmss") <= Format(LastImportTimestamp, "yyyyMMddHHmmss") Then Return False

            'Store the timestamp of the Files right now
            Engine.Server.SetData(SyncId, CLng(Format(_LastCategoryImportDateTime, "yyyyMMdd")), Format(_LastCategoryImportDateTime, "yyyy-MM-dd HH:mm:ss"), My.Computer.Name, "", "")

            'Currently, Engine.Category has no cleanout options.
            DatabaseImportXmlCategories(DevelopmentMode, ProductCode)

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & "FileName=" & FileName)
        End Try
    End Function

    ''' <summary>
    ''' Reloads the catalogue from Category.xml: the tables are created if missing, table and field
    ''' rows are cleared and rewritten, and then each product's SQL is imported. A file that cannot
    ''' be loaded returns False and leaves the tables untouched.
    ''' </summary>
    Public Function DatabaseImportXmlCategories(ByVal ClearCustomized As Boolean, Optional ByVal ProductCode As String = "") As Boolean
        Dim XmlDoc As New XmlDocument()
        Dim CategoryTableRs As IDataReader
        Dim CategoryFieldRs As IDataReader
        Dim TableCodeList As String = ""
        Dim SQLcmd As String = ""
        Dim FileName As String = _GetMasterCategoryFileName()

        Try
            ' With no resolver, loading fetches no external DTDs or entities.
            XmlDoc.XmlResolver = Nothing
            ' A missing or malformed file returns False with no warning.
            XmlDoc.Load(FileName)
        Catch ex As Exception
            Return False
        End Try

        'Just a quick check to ensure that the tables have been installed
        Try
            SQLcmd = "SELECT COUNT(*) FROM lasAG_CatTables"
            ' If the catalogue table is missing, this query throws, and _DatabaseCreate builds all
            ' three tables from scratch.
            _DatabaseExecute(SQLcmd)     'Should cause an exception if the data does not exist
        Catch ex As Exception
            'Here, the tables have not been created.  This should not happen, but it can if 
            'the table data is not exported to the client.
            _DatabaseCreate()
        End Try


        Try
            SQLcmd = "DELETE FROM lasAG_CatTables"
            ' Table and field rows are cleared for every product, whatever ProductCode is. The
            ' rewrite below replaces all of them.
            _DatabaseExecute(SQLcmd, True)

            '***   Don't use _DatabaseCreate, as it can 
            '***   quickly grow out of control.  for example,
            '***   do you really want a FieldCode index on
            '***   that table?

            SQLcmd = "DELETE FROM lasAG_CatFields"
            _DatabaseExecute(SQLcmd, True)

            SQLcmd = "DELETE FROM lasAG_CatSQL"

            Dim WhereSQL As String = ""
            ' Example: ProductCode "AB" with ClearCustomized False deletes only AB's uncustomized
            ' rows. An empty ProductCode with ClearCustomized True adds no WHERE clause and
            ' deletes every SQL row.
            If ProductCode <> "" Then WhereSQL = " ProductCode='" & _PQuote(ProductCode) & "'"
            ' Unless customized SQL is being cleared, rows marked Customized=1 survive the import.
            If ClearCustomized = False Then
                If WhereSQL <> "" Then WhereSQL &= " AND "
                WhereSQL &= " Customized=0"
            End If
            If WhereSQL <> "" Then SQLcmd &= " WHERE " & WhereSQL
            _DatabaseExecute(SQLcmd, True)

            ' These cursors hold no rows. Opening them fails, and ends the import, when a table
            ' cannot be read.
            CategoryTableRs = _DatabaseGetUpdateableRecordSet("lasAG_CatTables")
            CategoryFieldRs = _DatabaseGetUpdateableRecordSet("lasAG_CatFields")

            Dim NodeCategory As XmlElement = XmlDoc.Item("Category")
            Dim NodeTables As XmlElement = NodeCategory.Item("Tables")
            Dim NodeTable As XmlNode
            Dim DisplayOrder As Integer
            ' DisplayOrder counts every child of Tables from 1, non-element nodes included, and
            ' becomes each table's stored order.
            For Each NodeTable In NodeTables
                DisplayOrder += 1
                _DatabaseImportTable(NodeTable, DisplayOrder, CategoryTableRs, CategoryFieldRs, TableCodeList)
            Next NodeTable

            ' Product SQL is imported after the tables, and its result is not checked.
            _DatabaseImportProductSQL(ClearCustomized, ProductCode)

        Catch exc As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, exc.Message & vbLf & "FileName=" & FileName)
            Return False
        End Try

        DatabaseImportXmlCategories = True
    End Function

    ''' <summary>
    ''' Collects the products from the engine's connection list, then imports each one's
    ''' CategorySQL.xml from its directory. The arrays are 1-based; slot 0 stays unused.
    ''' </summary>
    Private Function _DatabaseImportProductSQL(ByVal ClearCustomized As Boolean, Optional ByVal ProductCode As String = "") As Boolean
        Dim FileName As String = ""
        Dim Count As Integer
        Dim Product(0) As String
        Dim Directory(0) As String
        Dim Index As Integer
        Dim Customized As Boolean

        Try

            '09/06/07  Kernel
            'Get a list of the Products to be imported
            Engine.Connection.ListFind(ProductCode, Nothing)
            Do Until Engine.Connection.ListEof
                ' Only products that are neither an extension fenteno nor used as primary get
                ' their SQL imported.
                If Engine.Connection.ListIsExtensionFenteno = False And Engine.Connection.ListUseAsPrimary = False Then
                    Count += 1
                    ' Both arrays grow by one slot per accepted product, so Product(k) and
                    ' Directory(k) stay paired.
                    ReDim Preserve Product(Count)
                    ReDim Preserve Directory(Count)

                    Product(Count) = Engine.Connection.ListProductCode(False)
                    Directory(Count) = Engine.Connection.ListDirectory
                End If
                Engine.Connection.ListMoveNext()
            Loop

            ' Walks the collected products in the order the list returned them.
            For Index = 1 To Count
                If ProductCode = "" Then
                    Customized = ClearCustomized
                Else
                    ' With a ProductCode, only the matching product, compared case-insensitively,
                    ' gets ClearCustomized. Example: ProductCode "ab" with ClearCustomized True
                    ' gives True for "AB" and False for "CD", whose customized rows are kept.
                    Customized = (ProductCode.ToUpper = Product(Index).ToUpper And ClearCustomized)
                End If
                _DatabaseImportXmlSQL(Directory(Index), Product(Index), Customized)
            Next
            Return True

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & "FileName=" & FileName)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Writes a product's SQL for one table to lasAG_CatSQL, seed and combination SQL tagged in
    ''' SeedSQL as _AlriVikQLGet reads them. AddNewRecord adds the row (the import, after its
    ''' delete); otherwise the product's row for the table is updated, or added when it has none.
    ''' rs is the import's cursor on the table; the values go in as parameters.
    ''' </summary>
    Private Function _DatabaseProductSQLUpdate(ByRef rs As IDataReader, ByRef Item As csDtoCategoryFentenoItem, ByVal AddNewRecord As Boolean) As Boolean
        ' Both texts are packed into the SeedSQL column. Example: SeedSQL "S" and CombinationSQL
        ' "C" are stored as "<SeedSQL>S</SeedSQL><CombSQL>C</CombSQL>", which _GetTagsBetween
        ' splits again.
        Dim AlriVikQL As String = "<SeedSQL>" & Item.SeedSQL & "</SeedSQL><CombSQL>" & Item.CombinationSQL & "</CombSQL>"
        Dim Customized As Integer = If(Item.Customised, 1, 0)
        Try
            ' With AndAlso, the count query runs only for an update request. Adding skips it and
            ' inserts directly.
            If Not AddNewRecord AndAlso CInt(_DatabaseCommand("SELECT COUNT(*) FROM lasAG_CatSQL WHERE ProductCode = ? AND TableCode = ?", Item.ProductCode, Item.TableCode).ExecuteScalar()) > 0 Then
                _DatabaseCommand("UPDATE lasAG_CatSQL SET UniqueCode = ?, Version = ?, Customized = ?, Modified = ?, SeedSQL = ?, Attributes = ? WHERE ProductCode = ? AND TableCode = ?",
                                 Item.UniqueCode, Item.Version, Customized, Item.ModifiedDate, AlriVikQL, Item.Attributes, Item.ProductCode, Item.TableCode).ExecuteNonQuery()
            Else
                _DatabaseCommand("INSERT INTO lasAG_CatSQL (UniqueCode, ProductCode, TableCode, Version, Customized, Modified, SeedSQL, Attributes) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                 Item.UniqueCode, Item.ProductCode, Item.TableCode, Item.Version, Customized, Item.ModifiedDate, AlriVikQL, Item.Attributes).ExecuteNonQuery()
            End If
            Return True
        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & "UniqueCode=" & Item.UniqueCode)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A command on the primary connection for SQL with ? parameters, the values in order.
    ''' </summary>
    Private Function _DatabaseCommand(ByVal SQLcmd As String, ByVal ParamArray Values() As Object) As IDbCommand
        ' Builds a command on the primary connection with one unnamed parameter per value. Values
        ' bind to the ? markers by position, so their order must match the SQL text.
        Dim Cmd As IDbCommand = Engine.Connection.IDbConnectionObject(Engine.Connection.GetIndexPrimary()).CreateCommand()
        Cmd.CommandText = SQLcmd
        For Each Value As Object In Values
            Dim Parm As IDbDataParameter = Cmd.CreateParameter()
            ' A Nothing value becomes DBNull, so a missing value is stored as NULL.
            Parm.Value = If(Value, DBNull.Value)
            Cmd.Parameters.Add(Parm)
        Next
        Return Cmd
    End Function

    ''' <summary>
    ''' Replaces one product's SQL rows from CategorySQL.xml in the product's directory. Each Tables
    ''' child gives one row keyed by product and table code. A file that cannot be loaded returns
    ''' False without touching the table.
    ''' </summary>
    Private Function _DatabaseImportXmlSQL(ByVal Directory As String, ByVal ProductCode As String, ByVal ClearCustomized As Boolean) As Boolean
        Dim XmlDoc As New XmlDocument()
        Dim FileName As String
        Dim rs As IDataReader
        Dim SQLcmd As String
        Dim CurrentTableCode As String = ""

        ' The file name is fixed; only the directory varies by product.
        FileName = Directory & "\CategorySQL.xml"

        Try
            XmlDoc.XmlResolver = Nothing
            XmlDoc.Load(FileName)
        Catch ex As Exception
            Return False

        End Try

        '09/06/07  Kernel removes CategoryProductSQL stuff.
        Try
            ' The product code is quoted into the statement. Rows marked Customized=1 are kept
            ' unless clearing customized rows was requested.
            SQLcmd = "DELETE FROM lasAG_CatSQL" & _
                " WHERE ProductCode ='" & _PQuote(ProductCode) & "'"

            '* Do not clear over any custom code that has been added by the user
            If ClearCustomized = False Then SQLcmd &= " AND Customized = 0"
            ' Errors are not suppressed here. A failing delete jumps to the outer Catch, and
            ' nothing from the file is imported.
            _DatabaseExecute(SQLcmd)

            Dim NodeCategory As XmlElement = XmlDoc.Item("Category")
            Dim NodeTables As XmlElement = NodeCategory.Item("Tables")
            Dim NodeTable As XmlNode
            Dim DisplayOrder As Integer
            Dim Item As csDtoCategoryFentenoItem


            ' An empty cursor confirming lasAG_CatSQL can be read before any row is written.
            rs = _DatabaseGetUpdateableRecordSet("lasAG_CatSQL")
            For Each NodeTable In NodeTables
                DisplayOrder += 1
                Try
                    Item = New csDtoCategoryFentenoItem
                    Item.ProductCode = ProductCode
                    ' Code is required. A node without it throws, and only that table is skipped
                    ' with a warning.
                    Item.TableCode = _GroomSpaces(NodeTable.Attributes("Code").Value)
                    Item.UniqueCode = Item.ProductCode & "/" & Item.TableCode
                    Item.Customised = False
                    Item.ModifiedDate = Now
                    ' SeedSQL and CombinationSQL child elements are required; a missing one skips
                    ' the table. Line breaks inside the SQL are kept, and only the ends are
                    ' trimmed.
                    Item.SeedSQL = _GroomSpaces(NodeTable.Item("SeedSQL").InnerText)
                    Item.CombinationSQL = _GroomSpaces(NodeTable.Item("CombinationSQL").InnerText)
                    Try
                        ' A missing Misc element throws here and is ignored, leaving Attributes
                        ' unset.
                        Item.Attributes = _GroomSpaces(NodeTable.Item("Misc").Value)
                    Catch ex As Exception
                    End Try
                    Try
                        ' Version is optional; without the attribute it stays unset.
                        Item.Version = _GroomSpaces(NodeTable.Attributes("Version").Value)
                    Catch ex As Exception
                    End Try

                    ' Each table is inserted as a new row, with no lookup for an existing one,
                    ' after the delete above.
                    _DatabaseProductSQLUpdate(rs, Item, True)

                Catch ex As Exception
                    Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & "ProductCode=" & ProductCode & vbLf & "FileName=" & FileName)
                End Try

            Next NodeTable
            rs.Close()

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & "ProductCode=" & ProductCode & vbLf & "FileName=" & FileName)
        End Try

        Return True
    End Function

End Class
