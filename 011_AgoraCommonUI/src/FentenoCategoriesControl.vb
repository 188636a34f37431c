' Shows a tree of products, their categories, tables and fields, and lets the user view, test and
' save the seed and combination SQL that each table holds per product. Initialize must supply the
' gateway first, and ProductCode and DevelopmentMode should be set before DisplayTree, which
' builds the tree from the gateway's category and product lists. Selecting a node runs
' PropertiesDisplay, which fills the property list and, for tables and fields, calls
' SeedSqlDisplay to load that product's SQL into the two editors. State is shared through
' txSQLstatement.Tag, which holds the table whose SQL is shown, and
' _CurrentCategoryFentenoItemIndex, which points at that table's entry. cmTest_Click runs the
' active editor's SQL, DisplayResults checks the result columns against the table's fields, and
' cmSave_Click writes both editors back to the entry.
Imports Agora.Engine
Imports System.IO
Imports Agora.Common.UI

Public Class FentenoCategoriesControl
    ''' <summary>
    ''' Gateway used by every other member for data, translation and error display; it is set only
    ''' by Initialize.
    ''' </summary>
    Private _Agora As Agora.Gateway.csAgora
    ''' <summary>
    ''' A blank value lets DisplayTree show every non-primary product; otherwise only the product
    ''' whose code matches ignoring case is shown. It is also passed to Category.ListGet.
    ''' </summary>
    Private _ProductCode As String = ""
    ''' <summary>
    ''' Passed to Category.ListGet when the tree is built, and inverted into the Customised flag
    ''' when SQL is saved.
    ''' </summary>
    Private _DevelopmentMode As Boolean = False
    ''' <summary>
    ''' Position in Alrivik.Item, within the table held in txSQLstatement.Tag, of the entry being
    ''' edited. A value of -1 means no entry is loaded, and cmSave_Click then only beeps.
    ''' </summary>
    Private _CurrentCategoryFentenoItemIndex As Integer = -1

    ''' <summary>
    ''' Must be called before any other member, because they all go through _Agora. The reference is
    ''' only stored.
    ''' </summary>
    Public Sub Initialize(ByRef Agora As Agora.Gateway.csAgora)

        _Agora = Agora

    End Sub

    ''' <summary>
    ''' Read only when DisplayTree runs, so a change shows at the next DisplayTree call.
    ''' </summary>
    Public Property ProductCode() As String
        Set(ByVal value As String)
            _ProductCode = value
        End Set
        Get
            Return _ProductCode
        End Get
    End Property

    Private Enum PROP_COL
        IS_DESC
        IS_VALUE
    End Enum

    ''' <summary>
    ''' Read by DisplayTree when it runs and by cmSave_Click at each save.
    ''' </summary>
    Public Property DevelopmentMode() As Boolean
        Get
            Return _DevelopmentMode
        End Get
        Set(ByVal value As Boolean)
            _DevelopmentMode = value
        End Set
    End Property

    ''' <summary>
    ''' Adds one category or table item under ParentNode, then recurses into its child items, then
    ''' adds a leaf node per field. A null item is skipped. An exception is reported here, so only
    ''' this item's remaining subtree is lost and the caller's loop goes on with the next sibling.
    ''' </summary>
    Private Sub DisplayTreeSubNode(ByRef ParentNode As TreeNode, ByRef TableItem As csDtoCategoryTableItem)
        Try

            If TableItem Is Nothing Then Exit Sub

            ' The label is CodeUser, two spaces, then Description. The Tag keeps the DTO so that
            ' PropertiesDisplay can choose its branch from the tag's type.
            Dim NewNode As TreeNode = ParentNode.Nodes.Add(TableItem.CodeUser & "  " & TableItem.Description)
            NewNode.Tag = TableItem
            ' A Type of 0 gets the table icon; any other type gets the folder icon.
            If TableItem.Type = 0 Then
                NewNode.ImageKey = "table"
                NewNode.SelectedImageKey = "table"
            Else
                NewNode.ImageKey = "folder"
                NewNode.SelectedImageKey = "folder"
            End If

            ' Child items are added before fields, so the field nodes of an item follow its
            ' sub-items.
            If TableItem.Item IsNot Nothing Then
                For X As Integer = 0 To TableItem.Item.Length - 1
                    DisplayTreeSubNode(NewNode, TableItem.Item(X))
                Next
            End If

            ' Field nodes are direct children of this item's node. PropertiesDisplay relies on
            ' that when it reads TreeNode.Parent.Tag as the field's table.
            If TableItem.Fields IsNot Nothing Then
                Dim SubNode As TreeNode
                For X As Integer = 0 To TableItem.Fields.Item.Length - 1
                    SubNode = NewNode.Nodes.Add(TableItem.Fields.Item(X).Description)
                    SubNode.Tag = TableItem.Fields.Item(X)
                    ' The icon comes from the field's data type. A type not listed here gets no
                    ' image key.
                    Select Case TableItem.Fields.Item(X).DataType

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_ALFANUM
                            SubNode.ImageKey = "string"
                            SubNode.SelectedImageKey = "string"
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_MONEY
                            SubNode.ImageKey = "currency"
                            SubNode.SelectedImageKey = "currency"
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_AGORA_PERIOD
                            SubNode.ImageKey = "period"
                            SubNode.SelectedImageKey = "period"
                        ' Decimal, integer and single fields share the number icon; money and
                        ' percent have their own icons.
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DECIMAL, _
                             csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_INT16, _
                             csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_INT32, _
                             csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_INT64, _
                             csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_SINGLE
                            SubNode.ImageKey = "number"
                            SubNode.SelectedImageKey = "number"
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DATE, _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DATETIME, _
                        csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DATE, _
                        csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Agora_DATETIME
                            SubNode.ImageKey = "date"
                            SubNode.SelectedImageKey = "date"

                        Case _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_TIME, _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_TIMESPAN
                            SubNode.ImageKey = "time"
                            SubNode.SelectedImageKey = "time"

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_PERCENT
                            SubNode.ImageKey = "percent"
                            SubNode.SelectedImageKey = "percent"

                    End Select
                Next

            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree. Each product that passes the filter becomes a root node, and the
    ''' full category list is repeated beneath every one of them. Any exception is reported and
    ''' leaves the tree as far as it was built.
    ''' </summary>
    Public Sub DisplayTree()
        Try
            ' Fetched before the tree is cleared, so a failure here leaves the old tree on screen.
            Dim CategoryList As csDtoCategoryList = _Agora.Fenteno.Category.ListGet(_ProductCode, _DevelopmentMode)

            tvTables.Nodes.Clear()
            ' Also resets the save index to -1, so nothing from the old tree can be saved.
            PropertiesClearALL()

            Dim pList As csDtoProductList = _Agora.Fenteno.Product.ListGet(True)

            For X As Integer = 0 To pList.Item.Length - 1

                ' Example: products A (primary), B and C with a blank ProductCode give roots B and
                ' C; with ProductCode "c" only C is added.
                If pList.Item(X).IsPrimary = True Then Continue For
                If ((_ProductCode.Trim <> "") And (_ProductCode.ToUpper <> pList.Item(X).Code.ToUpper)) Then Continue For

                ' Root nodes are always products, and FentenoCodeGet stops its upward walk at
                ' them.
                Dim NewNode As TreeNode = tvTables.Nodes.Add(pList.Item(X).Description)
                NewNode.Tag = pList.Item(X)

                If pList.Item(X).Branding.IconSmall IsNot Nothing Then

                    ' The icon bytes are decoded and appended to the image list, so the new image
                    ' sits at the last index.
                    Dim fileimage As System.Drawing.Image = Image.FromStream(New MemoryStream(pList.Item(X).Branding.IconSmall))
                    ImgFields.Images.Add(fileimage)

                    NewNode.ImageIndex = ImgFields.Images.Count - 1
                    NewNode.SelectedImageIndex = NewNode.ImageIndex
                Else

                    NewNode.ImageKey = "database"
                    NewNode.SelectedImageKey = "database"

                End If
                ' Top-level items are built inline like DisplayTreeSubNode does it. Only their
                ' child items are passed on, so fields appear as nodes only for items below the
                ' top level.
                For Y As Integer = 0 To CategoryList.Item.Length - 1
                    Dim Node As TreeNode = NewNode.Nodes.Add(CategoryList.Item(Y).CodeUser & "  " & CategoryList.Item(Y).Description)
                    Node.Tag = CategoryList.Item(Y)
                    If CategoryList.Item(Y).Type = 0 Then
                        Node.ImageKey = "table"
                        Node.SelectedImageKey = "table"
                    Else
                        Node.ImageKey = "folder"
                        Node.SelectedImageKey = "folder"
                    End If
                    If CategoryList.Item(Y).Item IsNot Nothing Then
                        For K As Integer = 0 To CategoryList.Item(Y).Item.Length - 1
                            DisplayTreeSubNode(Node, CategoryList.Item(Y).Item(K))
                        Next
                    End If
                Next
            Next


        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Fills the property list for the selected node and sets up the editors. The branch depends on
    ''' the runtime type name of the node's tag: products and categories clear the editors, while
    ''' tables and fields load that product's SQL through SeedSqlDisplay.
    ''' </summary>
    Private Sub PropertiesDisplay(ByRef TreeNode As TreeNode)
        Try
            PropertiesClearALL()
            ' Everything is disabled first and each branch enables what applies. A category item
            ' of another type leaves through Case Else with the editors disabled.
            cmSave.Enabled = False
            cmTest.Enabled = False
            txSQLstatement.Enabled = False
            txCombinationSQL.Enabled = False


            ' The match is on type name strings, so renaming a DTO class silently stops its nodes
            ' from showing properties.
            Select Case TypeName(TreeNode.Tag)

                Case "csDtoProductItem"
                    Dim Product As csDtoProductItem = TreeNode.Tag
                    PropertiesItemAdd("@FENTENO", Product.Description)
                    PropertiesItemAdd("@CODE", Product.Code)
                    PropertiesItemAdd("@VERSION", Product.Version)

                    ' Assigning a different Text fires the TextChanged handlers, which turn Save
                    ' back on and recompute Test, so these buttons can end up enabled after this
                    ' branch.
                    txSQLstatement.Text = ""
                    txSQLstatement.Tag = ""
                    txCombinationSQL.Text = ""
                    txCombinationSQL.Tag = ""

                    lvPreview.Items.Clear()
                    lvPreview.Columns.Clear()


                Case "csDtoCategoryTableItem"

                    Dim CategoryItem As csDtoCategoryTableItem = TreeNode.Tag

                    Select Case CategoryItem.Type

                        Case csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.Category

                            PropertiesItemAdd("@DESCRIPTION", CategoryItem.Description)
                            PropertiesItemAdd("@BGT_USERCODE", CategoryItem.CodeUser)
                            PropertiesItemAdd("@INTERNALCODE", CategoryItem.Code)

                            txSQLstatement.Text = ""
                            txSQLstatement.Tag = ""
                            txCombinationSQL.Text = ""
                            txCombinationSQL.Tag = ""


                            lvPreview.Items.Clear()
                            lvPreview.Columns.Clear()


                        Case csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.Table
                            PropertiesItemAdd("@DESCRIPTION", CategoryItem.Description)
                            PropertiesItemAdd("@BGT_USERCODE", CategoryItem.CodeUser)
                            PropertiesItemAdd("@INTERNALCODE", CategoryItem.Code)

                            PropertiesItemAdd("@DIMENSION", CategoryItem.IsDimension)
                            PropertiesItemAdd("@DIMENSION_CAT", CategoryItem.DimensionCategory)
                            PropertiesItemAdd("@FACT_TABLE", CategoryItem.IsFact)
                            PropertiesItemAdd("@FACT_TABLE_CAT", CategoryItem.FactCategory)
                            PropertiesItemAdd("@HIDDEN", CategoryItem.IsHidden)

                            ' Walks up from the table node to its product node to find which
                            ' product's seed to load.
                            Dim FentenoCode As String = FentenoCodeGet(TreeNode)

                            txSQLstatement.Enabled = True
                            txCombinationSQL.Enabled = True
                            SeedSqlDisplay(FentenoCode, CategoryItem)
                        Case Else
                            Exit Sub
                    End Select


                Case "csDtoCategoryFieldItem"
                    Dim FieldItem As csDtoCategoryFieldItem = TreeNode.Tag

                    txSQLstatement.Enabled = True
                    txCombinationSQL.Enabled = True

                    PropertiesItemAdd("@DESCRIPTION", FieldItem.Description)
                    PropertiesItemAdd("@CODE_PATH", "[" & FieldItem.CodePath & "]")
                    PropertiesItemAdd("@DATATYPE", FieldItem.DataType.ToString)
                    PropertiesItemAdd("@SQL_FIELD_LEN", FieldItem.Length)
                    PropertiesItemAdd("@OPTIONAL", FieldItem.OptionalValue)
                    PropertiesItemAdd("@HIDDEN", FieldItem.Hidden)

                    ' The parent is the table node built by DisplayTreeSubNode, so a field shows
                    ' its table's SQL.
                    Dim CategoryItem As csDtoCategoryTableItem = TreeNode.Parent.Tag

                    Dim FentenoCode As String = FentenoCodeGet(TreeNode)
                    SeedSqlDisplay(FentenoCode, CategoryItem)

            End Select

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub  '==PropertiesDisplay

    ''' <summary>
    ''' Loads the seed and combination SQL of the given product from the table's Alrivik list. If
    ''' the product has no entry, both editors and their tags are cleared.
    ''' </summary>
    Private Sub SeedSqlDisplay(ByVal FentenoCode As String, ByRef TableItem As csDtoCategoryTableItem)
        ' An empty code means no product ancestor was found. The editors keep their previous text,
        ' while the index stays at -1 from PropertiesClearALL.
        If FentenoCode = "" Then Exit Sub

        If TableItem.Alrivik.Item Is Nothing Then Exit Sub

        For X As Integer = 0 To TableItem.Alrivik.Item.Length - 1

            ' The engine gives each seed's product code in capitals.
            If TableItem.Alrivik.Item(X).ProductCode = FentenoCode.ToUpper Then

                ' After a clearing the Tag holds an empty string, so this check fails and the seed
                ' is loaded in full.
                If TypeName(txSQLstatement.Tag) = "csDtoCategoryTableItem" Then
                    Dim QCategoryTemp As csDtoCategoryTableItem = txSQLstatement.Tag
                    ' The same table item object is tagged under every product node, so its
                    ' CurrentFentenoCode records which product's seed was last loaded. If the same
                    ' table and product are already shown, the text boxes are left alone and any
                    ' typed but unsaved SQL survives selecting another field of that table.
                    If QCategoryTemp.Alrivik.CurrentFentenoCode = FentenoCode AndAlso QCategoryTemp.Code = TableItem.Code Then
                        ' PropertiesClearALL has just set the index to -1, so it must be restored
                        ' here even though the text is kept, or Save would only beep.
                        _CurrentCategoryFentenoItemIndex = X
                        txSQLstatement_TextChanged(Nothing, Nothing)
                        Exit Sub
                    End If
                End If


                ' Assigning text that differs fires the TextChanged handlers. The explicit call
                ' below also covers text identical to what was shown, which fires nothing.
                txSQLstatement.Text = TableItem.Alrivik.Item(X).SeedSQL
                txCombinationSQL.Text = TableItem.Alrivik.Item(X).CombinationSQL
                ' Refreshes the Test and Save buttons for the loaded text.
                txSQLstatement_TextChanged(Nothing, Nothing)
                ' Stored on the shared table object, where the check above reads it on the next
                ' selection.
                TableItem.Alrivik.CurrentFentenoCode = FentenoCode
                txSQLstatement.Tag = TableItem
                ' cmSave_Click reads this index into TableItem.Alrivik.Item. PropertiesClearALL
                ' resets it to -1, and Save then only beeps until a seed has been loaded here.
                _CurrentCategoryFentenoItemIndex = X

                ' Old preview rows belonged to other SQL, so they are dropped.
                lvPreview.Items.Clear()
                lvPreview.Columns.Clear()

                Exit Sub
            End If
        Next X

        ' This is reached only when no Alrivik entry matches the product code.
        txSQLstatement.Text = ""
        ' An empty string, not a table, goes in the Tag, so the match check above fails on the
        ' next selection.
        txSQLstatement.Tag = ""
        txCombinationSQL.Text = ""
        txCombinationSQL.Tag = ""

        lvPreview.Items.Clear()
        lvPreview.Columns.Clear()

    End Sub

    ' @FENTENO
    Private Function FentenoCodeGet(ByRef TreeNode As TreeNode) As String
        ' Recurses toward the root until it meets a product tag. Example: a field under a table,
        ' under a category, under product B returns B's Code; a root without a product tag returns
        ' an empty string.
        Select Case TypeName(TreeNode.Tag)
            Case "csDtoProductItem"
                Dim Product As csDtoProductItem = TreeNode.Tag
                Return Product.Code
            Case Else
                If TreeNode.Level = 0 Then Return ""
                Return FentenoCodeGet(TreeNode.Parent)
        End Select

    End Function

    ' @Propiedades
    Private Sub PropertiesItemAdd(ByVal Description As String, ByVal Value As String)
        Dim listItem As ListViewItem
        ' Both the label key and the value go through TransMes. Booleans and numbers reach Value
        ' already converted to their string form.
        listItem = lvProperties.Items.Add(_Agora.Culture.TransMes(Description))
        listItem.SubItems.Add(_Agora.Culture.TransMes(Value))
    End Sub

    ' @Propiedades
    Private Sub PropertiesClearALL()
        Try
            ' Save is enabled here, but PropertiesDisplay disables it again right after calling
            ' this.
            cmSave.Enabled = True
            ' Every new selection starts with no loaded entry, so Save cannot write into the
            ' previous table's entry.
            _CurrentCategoryFentenoItemIndex = -1
            lvProperties.Items.Clear()

            lvProperties.View = System.Windows.Forms.View.Details
            lvProperties.Columns.Clear()

            ' The columns are rebuilt each time because Columns.Clear above removed them.
            lvProperties.Columns.Add(_Agora.Culture.TransMes("@DESCRIPTION"), 200, HorizontalAlignment.Left)
            lvProperties.Columns.Add(_Agora.Culture.TransMes("@VALUE"), 400, HorizontalAlignment.Left)
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Runs the SQL of the active tab and previews it. Save is disabled while it runs and enabled
    ''' again only for a result without feedback messages. The Finally block turns Test back on for
    ''' every path, the early exits included.
    ''' </summary>
    Private Sub cmTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmTest.Click
        Try

            Dim rs As New csDtoRecordSet

            Dim SQLStatement As String = ""

            ' Tab 0 holds the seed SQL; any other tab runs the combination SQL. Both are checked
            ' later against the same table fields.
            If tbSQL.SelectedIndex = 0 Then
                SQLStatement = Trim(txSQLstatement.Text)
            Else
                SQLStatement = Trim(txCombinationSQL.Text)
            End If

            If SQLStatement = "" Then Exit Sub


            lvPreview.Items.Clear()
            cmTest.Enabled = False
            cmSave.Enabled = False

            Dim Generic As csDtoQueryFeedBackList = _Agora.Fenteno.Query.ExecuteSQL(SQLStatement, rs)

            ' Any feedback item counts as a failure: each message is shown and Save stays
            ' disabled.
            If Generic.Item IsNot Nothing Then
                For X As Short = 0 To Generic.Item.Length - 1
                    MsgBox(Generic.Item(X).UserMessage & vbLf & Generic.Item(X).DeveloperMessage)
                Next
                Exit Sub
            End If

            ' Enabled before DisplayResults, which turns it off again on a column mismatch or an
            ' exception.
            cmSave.Enabled = True
            DisplayResults(rs)


        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)

        Finally
            cmTest.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds the preview columns, checks each result column against the matching field of the
    ''' table in txSQLstatement.Tag, and lists the rows. Save ends up enabled only when no mismatch
    ''' was found.
    ''' </summary>
    Private Sub DisplayResults(ByRef rs As csDtoRecordSet)

        Dim Lerror As String = ""
        Dim LVItem As ListViewItem = Nothing

        Dim QItem As csDtoCategoryTableItem

        Try
            ' ListView.Clear removes both the items and the columns.
            lvPreview.Clear()
            lvPreview.View = View.Details

            ' The table that the seed SQL belongs to is kept in txSQLstatement.Tag by
            ' SeedSqlDisplay.
            QItem = txSQLstatement.Tag

            If rs.Debug IsNot Nothing Then
                If rs.Debug.Active Then
                    _Agora.Debug.ShowInfo("Query Time=" & rs.Debug.QueryTimeSec, rs.Debug.SqlStatement)
                End If
            End If

            ' Numeric columns are right-aligned, and every column is 100 pixels wide.
            If rs.Columns.Item IsNot Nothing Then
                For X As Integer = 0 To rs.Columns.Item.Length - 1

                    Dim Al As HorizontalAlignment = HorizontalAlignment.Left

                    If rs.Columns.Item(X).IsNumeric Then Al = HorizontalAlignment.Right

                    lvPreview.Columns.Add(rs.Columns.Item(X).Description, 100, Al)

                Next
            End If

            ' With no rows, the type check is skipped and Save keeps the state cmTest_Click left;
            ' the Finally block still closes the page.
            If rs.Item Is Nothing Then Exit Sub

            If rs.Columns.Item IsNot Nothing Then
                For X As Integer = 0 To rs.Columns.Item.Length - 1

                    ' Result column X is checked against field X of the table held in
                    ' txSQLstatement.Tag, so the query must return its columns in the same order
                    ' as the table's fields. An index with no matching field throws into the Catch
                    ' below, which disables Save.
                    Select Case QItem.Fields.Item(X).DataType

                        ' A text field accepts only a text column.
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_ALFANUM
                            Select Case rs.Columns.Item(X).DataType
                                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_ALFANUM
                                Case Else
                                    Lerror &= _Agora.Culture.TransMes("@INVALID_DA_TYP") & "  [" & QItem.Fields.Item(X).Description & "]" & vbLf
                            End Select

                        ' A date field accepts a date or datetime column of either kind.
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DATE, _
                             csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DATETIME, _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Agora_DATETIME

                            Select Case rs.Columns.Item(X).DataType
                                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DATETIME,
                                     csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DATE

                                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Agora_DATETIME
                                Case Else
                                    Lerror &= _Agora.Culture.TransMes("@INVALID_DA_TYP") & "  [" & QItem.Fields.Item(X).Description & "]" & vbLf
                            End Select

                        ' A period field accepts a period or text column; any other type is a
                        ' mismatch.
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_AGORA_PERIOD
                            Select Case rs.Columns.Item(X).DataType

                                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_AGORA_PERIOD, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_ALFANUM
                                    'Do Nothing
                                Case Else

                                    ' Columns shorter than 7 also get a format hint. Example: a
                                    ' numeric column of length 6 is reported with the period
                                    ' patterns appended.
                                    If rs.Columns.Item(X).Length < 7 Then
                                        Lerror &= _Agora.Culture.TransMes("@INVALID_DA_TYP") & "  [" & QItem.Fields.Item(X).Description & "]  yyyy/mmm,yyyyppp" & vbLf
                                    Else
                                        Lerror &= _Agora.Culture.TransMes("@INVALID_DA_TYP") & "  [" & QItem.Fields.Item(X).Description & "]" & vbLf
                                    End If

                            End Select

                        ' Only IsNumeric is tested, not the exact type, so for example an integer
                        ' column is accepted for a money field.
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DECIMAL, _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_INT16, _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_INT32, _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_INT64, _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_MONEY,
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_SINGLE, _
                            csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_PERCENT

                            If rs.Columns.Item(X).IsNumeric = False Then
                                Lerror &= _Agora.Culture.TransMes("@INVALID_DA_TYP") & "  [" & QItem.Fields.Item(X).Description & "]" & vbLf
                            End If

                        ' Any other field type, such as time or timespan, is reported as a
                        ' mismatch whatever the column holds.
                        Case Else
                            Lerror &= _Agora.Culture.TransMes("@INVALID_DA_TYP") & "  [" & QItem.Fields.Item(X).Description & "]" & vbLf
                    End Select
                Next
            End If

            ' All mismatches are shown together in one box, and the rows are still listed below.
            If Lerror <> "" Then
                MsgBox(Lerror, vbExclamation, _Agora.Culture.TransMes("@ERROR_DETECTED"))
            End If


            ' Each row becomes one list item: column 0 creates it and the later columns become its
            ' subitems.
            For ROW As Int32 = 0 To rs.Item.Length - 1
                For DC_IDX As Integer = 0 To rs.ColumnCount - 1

                    Select Case rs.Columns.Item(DC_IDX).DataType
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_DATE

                            If DC_IDX = 0 Then
                                LVItem = lvPreview.Items.Add(Format(rs.Item(ROW).Value(DC_IDX), "yyyy-MM-dd"))
                            Else
                                LVItem.SubItems.Add(Format(rs.Item(ROW).Value(DC_IDX), "yyyy-MM-dd"))
                            End If

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_MONEY
                            If DC_IDX = 0 Then
                                ' The C2 format gives currency with two decimals in the current
                                ' culture.
                                LVItem = lvPreview.Items.Add(Format(rs.Item(ROW).Value(DC_IDX), "C2"))
                            Else
                                LVItem.SubItems.Add(Format(rs.Item(ROW).Value(DC_IDX), "C2"))
                            End If
                        Case Else
                            If DC_IDX = 0 Then
                                LVItem = lvPreview.Items.Add(rs.Item(ROW).Value(DC_IDX).ToString)
                            Else
                                LVItem.SubItems.Add(rs.Item(ROW).Value(DC_IDX).ToString)
                            End If
                    End Select

                Next


                ' Normal rows keep the default background; each other row category gets its own
                ' colour.
                Select Case rs.Item(ROW).Category
                    Case csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.Normal
                    Case csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.Title
                        LVItem.BackColor = Color.LightGray
                    Case csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.Level0
                        LVItem.BackColor = Color.LightBlue
                    Case csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.Level1
                        LVItem.BackColor = Color.LightGreen
                    Case Else
                        LVItem.BackColor = Color.LightSalmon
                End Select
            Next
            ' Save stays enabled only when every column passed the check.
            cmSave.Enabled = (Lerror = "")

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            cmSave.Enabled = False
        Finally
            ' The page handle is closed once the recordset has been handled, with or without rows.
            If rs.Page IsNot Nothing AndAlso rs.Page.Active Then
                _Agora.Fenteno.Query.PageHandleClose(rs.Page.Handle)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Every selection, including one made from code, rebuilds the properties and editors.
    ''' </summary>
    Private Sub tvTables_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTables.AfterSelect
        PropertiesDisplay(e.Node)
    End Sub

    ''' <summary>
    ''' Test is enabled when either editor has text, but cmTest_Click runs only the active tab, so a
    ''' click with that tab blank does nothing.
    ''' </summary>
    Private Sub txSQLstatement_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txSQLstatement.TextChanged
        cmTest.Enabled = ((Trim(txSQLstatement.Text) <> "") Or (Trim(txCombinationSQL.Text) <> ""))
        ' Any edit enables Save; cmSave_Click still refuses while no entry is loaded.
        cmSave.Enabled = True
    End Sub


    ''' <summary>
    ''' Same rule as the seed editor, so both boxes keep the buttons in step.
    ''' </summary>
    Private Sub txCombinationSQL_TextChanged(sender As Object, e As EventArgs) Handles txCombinationSQL.TextChanged
        cmTest.Enabled = ((Trim(txSQLstatement.Text) <> "") Or (Trim(txCombinationSQL.Text) <> ""))
        cmSave.Enabled = True

    End Sub

    ''' <summary>
    ''' Writes both editors into the loaded entry and sends it to the engine. A missing index, a
    ''' null entry or an entry without product or table code only beeps.
    ''' </summary>
    Private Sub cmSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSave.Click
        Try

            ' An index of -1 means no entry was loaded for the current selection; the Tag may then
            ' be an empty string, which the cast below would not accept.
            If _CurrentCategoryFentenoItemIndex = -1 Then
                Beep()
                Exit Sub
            End If

            ' The index refers to this table's Alrivik list, as set by SeedSqlDisplay.
            Dim Item As csDtoCategoryTableItem = txSQLstatement.Tag
            Dim itm As csDtoCategoryFentenoItem = Item.Alrivik.Item(_CurrentCategoryFentenoItemIndex)

            If itm Is Nothing Then
                Beep()
                Exit Sub
            End If

            If itm.ProductCode = "" Or itm.TableCode = "" Then
                Beep()
                Exit Sub
            End If

            ' itm is the entry object held by the tree's category list, so these changes are seen
            ' on reselection even if UpdateSQL then fails.
            itm.SeedSQL = Trim(txSQLstatement.Text)
            itm.CombinationSQL = Trim(txCombinationSQL.Text)

            itm.ModifiedDate = Now
            ' Saves made outside development mode are marked as customised.
            itm.Customised = Not (_DevelopmentMode)

            ' A failure here is reported by the Catch below; the in-memory edits remain.
            _Agora.Fenteno.Category.UpdateSQL(itm)

        Catch ex As Exception

            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)

        End Try

    End Sub
End Class
