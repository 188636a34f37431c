Imports Agora.CommonUI
Imports Agora.Engine

''' <summary>
''' The common UI's dialogs that work through a gateway session: local mode, against the engine
''' started behind its licence gate on the sample database (LocalSession, shared with 018's tests),
''' each opened under Xvfb through its own Show call.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class CommonUiSessionTests

    Private S As LocalSession

    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    ''' <summary>
    ''' Runs show while a timer hands the first visible form of type T to work once; every other
    ''' window that comes up on the way (message boxes) is recorded and closed. A click that opens
    ''' further windows is posted (BeginInvoke), so that this timer goes on ticking.
    ''' </summary>
    Private Function WhileOpen(Of T As Form, R)(ByVal work As Action(Of T), ByVal show As Func(Of R)) As R
        Dim done As Boolean
        Dim afterWork As Integer
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub(sender, e)
                                   For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                       If TypeOf f Is T Then
                                           If f.Visible AndAlso Not done Then
                                               done = True
                                               Try
                                                   work(DirectCast(f, T))
                                               Catch ex As Exception
                                                   S.Messages.Add(ex.ToString())
                                               End Try
                                           ElseIf f.Visible AndAlso done Then
                                               ' A dialog that its work left open is closed after a while, so show always returns.
                                               afterWork += 1
                                               If afterWork > 50 Then
                                                   S.Messages.Add(f.Text & ": left open")
                                                   f.Close()
                                               End If
                                           End If
                                       ElseIf f.Visible Then
                                           Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                           S.Messages.Add(f.Text & ": " & If(field Is Nothing, "", CStr(field.GetValue(f))))
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            Return show()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
    End Function

    <Test>
    Public Sub TheLogonDialogShowsTheLicenceAsTheEngineReportsItAndLogsTheUserOn()
        S = LocalSession.Start()
        CommonUIBase.Initialise(S.Client)
        Dim shown As New List(Of String)
        Dim ok = WhileOpen(Of UserLogonForm, Boolean)(
            Sub(f)
                shown.Add(CStr(f.LbMode.Tag))
                For Each item As ListViewItem In f.lvProducts.Items
                    shown.Add(item.Text)
                Next
                f.txUserCode.Text = "ANNA"
                f.txUserPassword.Text = "secret1"
                f.BeginInvoke(New MethodInvoker(AddressOf f.cmOK.PerformClick))
            End Sub,
            Function() New UserLogon(S.Client).Show("", csDtoUser.LS_USER_VALIDATE_MODE.NORMAL))

        Assert.That(ok, [Is].True, String.Join(" / ", S.Messages))
        Assert.That(S.Client.Users.LogonDone, [Is].True)
        ' Without a serialisation the engine runs in demo mode, and the product list holds the sample product.
        Assert.That(shown(0), [Is].EqualTo("@DEMO_MODE"))
        Assert.That(shown, Has.Member("Vision"))
    End Sub

    ''' <summary>
    ''' The designer's SQL tab with a query built through the gateway: its SQL shown and run there.
    ''' </summary>
    <Test>
    Public Sub TheQueryDesignersSqlTabShowsAndRunsABuiltQuery()
        S = LocalSession.LoggedOn()
        CommonUIBase.Initialise(S.Client)
        Dim query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        query.OutputList.Add("Vision.SA_CUSTOMER.CUST_NAME")
        query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "SOUTH", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim sql As String = Nothing
        Assert.That(S.Client.Fenteno.Query.ConvertQueryToSQL(query, sql).Item, [Is].Null)

        Dim designer As New QueryDefinitionForm
        Dim shown As String = "", rows As New List(Of String), errorShown As Boolean = True
        WhileOpen(Of QueryDefinitionForm, DialogResult)(
            Sub(f)
                f.tabQuery.SelectedIndex = 1
                f.ucQuerySql.SQL = sql
                shown = f.ucQuerySql.rtbQuerySql.Text
                f.ucQuerySql.Execute()
                errorShown = f.ucQuerySql.lblError.Visible
                For Each row As DataGridViewRow In f.ucQuerySql.dgvResult.Rows
                    If Not row.IsNewRow Then rows.Add(CStr(row.Cells(0).Value))
                Next
                f.cmdCancel.PerformClick()
            End Sub,
            Function() designer.ShowDialog())

        Assert.That(shown.Replace(vbCr, ""), [Is].EqualTo(sql.Replace(vbCr, "")))
        Assert.That(errorShown, [Is].False, String.Join(" / ", S.Messages))
        Assert.That(rows, [Is].EqualTo({"Birch Supplies"}))
        Assert.That(designer.Cancelled, [Is].True)
    End Sub

    ''' <summary>
    ''' A field dragged from the designer's field tree onto its output grid (what the tree's
    ''' ItemDrag hands to DoDragDrop, dropped there) shows as an output row with its description
    ''' and data type, and goes into the designer's query.
    ''' </summary>
    <Test>
    Public Sub AFieldDraggedToTheDesignersOutputGridShowsItsDescriptionAndType()
        S = LocalSession.LoggedOn()
        CommonUIBase.Initialise(S.Client)
        Dim query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        query.OutputList.Add("SA_CUSTOMER.CUST_NAME")
        Dim sql As String = Nothing
        Assert.That(S.Client.Fenteno.Query.ConvertQueryToSQL(query, sql).Item, [Is].Null)

        Dim designer As New QueryDefinitionForm With {.SQL = sql}
        Dim rows As New List(Of String), designed As String = "", shown As Integer
        WhileOpen(Of QueryDefinitionForm, DialogResult)(
            Sub(f)
                Dim c = f.ucQueryDefinition
                Dim node = c.SelectionTreeGetNode("SA_CUSTOMER.BALANCE")
                c.tvSelection.SelectedNode = node
                Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim itemType = GetType(QueryDefinitionControl).GetNestedType("qdDragDropItem", Reflection.BindingFlags.NonPublic)
                Dim item = Activator.CreateInstance(itemType)
                itemType.GetProperty("Source").SetValue(item, [Enum].Parse(itemType.GetProperty("Source").PropertyType, "Selection"))
                itemType.GetProperty("FieldItem").SetValue(item, GetType(QueryDefinitionControl).GetMethod("GetFieldItem", flags).Invoke(c, {node.Name}))
                Dim drop As New DragEventArgs(New DataObject(item), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)
                GetType(Control).GetMethod("OnDragDrop", flags).Invoke(c.dgvOutput, {drop})
                For Each row As DataGridViewRow In c.dgvOutput.Rows
                    ' The row's output item (on its first cell) and the texts its cells show.
                    Dim output = row.Cells(0).Tag
                    Dim description = CStr(output.GetType().GetProperty("Description").GetValue(output))
                    Dim field = CType(output.GetType().GetProperty("FieldItem").GetValue(output), csDtoFieldItem)
                    rows.Add(description & " " & CInt(field.DataType))
                    If row.Cells.Cast(Of DataGridViewCell).Any(Function(cell) Equals(cell.Value, description)) Then shown += 1
                Next
                designed = c.SQL
                f.cmdCancel.PerformClick()
            End Sub,
            Function() designer.ShowDialog())

        Assert.That(rows, [Is].EqualTo({"SA_CUSTOMER/CUST_NAME " & CInt(csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING),
                                        "SA_CUSTOMER/BALANCE " & CInt(csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY)}), String.Join(" / ", S.Messages))
        Assert.That(shown, [Is].EqualTo(2))
        Assert.That(designed, Does.Contain("BALANCE"))
    End Sub

    ''' <summary>
    ''' The designer's filter menu item shown as not equal, picked for a filter row, makes the
    ''' designer's query compare that filter with not equal.
    ''' </summary>
    <Test>
    Public Sub TheFilterMenusNotEqualItemMakesTheFilterCompareNotEqual()
        S = LocalSession.LoggedOn()
        CommonUIBase.Initialise(S.Client)
        Dim query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        query.OutputList.Add("Vision.SA_CUSTOMER.CUST_NAME")
        query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "SOUTH", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim sql As String = Nothing
        Assert.That(S.Client.Fenteno.Query.ConvertQueryToSQL(query, sql).Item, [Is].Null)

        Dim designer As New QueryDefinitionForm With {.SQL = sql}
        Dim designed As String = "", label As String = ""
        WhileOpen(Of QueryDefinitionForm, DialogResult)(
            Sub(f)
                Dim c = f.ucQueryDefinition
                Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim row = c.dgvFilter.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Tag.CodePath).EndsWith("REGION")).Index
                GetType(QueryDefinitionControl).GetMethod("SynchroniseFilterContextMenu", flags).Invoke(c, {c.dgvFilter.GetCellRange(c.dgvFilter(2, row))})
                Dim menu = CType(GetType(QueryDefinitionControl).GetField("_cmsFilter", flags).GetValue(c), ContextMenuStrip)
                Dim item = CType(CType(menu.Items("filterOptionsComparisonOperator"), ToolStripMenuItem).DropDownItems("filterOptionsComparisonOperatorNotEqual"), ToolStripMenuItem)
                label = item.Text
                item.PerformClick()
                designed = c.SQL
                f.cmdCancel.PerformClick()
            End Sub,
            Function() designer.ShowDialog())

        Assert.That(label, [Is].EqualTo(S.Client.Culture.TransMes("@BGT_OPNE")))
        Assert.That(designed, Does.Contain("<> 'SOUTH'"), String.Join(" / ", S.Messages))
    End Sub

    ''' <summary>
    ''' The designer closed by its window's close box answers as cancelled, as Cancel does.
    ''' </summary>
    <Test>
    Public Sub TheQueryDesignerClosedByItsCloseBoxIsCancelled()
        S = LocalSession.LoggedOn()
        CommonUIBase.Initialise(S.Client)
        Dim designer As New QueryDefinitionForm
        WhileOpen(Of QueryDefinitionForm, DialogResult)(
            Sub(f) f.Close(),
            Function() designer.ShowDialog())

        Assert.That(designer.Cancelled, [Is].True)
    End Sub

    ''' <summary>
    ''' The designer accepted with OK answers with its query's SQL, not cancelled, and with its
    ''' settings as a whole XML document, which a designer given them restores, also when they are
    ''' written without whitespace between elements.
    ''' </summary>
    <Test>
    Public Sub TheQueryDesignerAcceptedWithOkAnswersWithItsSqlAndSettings()
        S = LocalSession.LoggedOn()
        CommonUIBase.Initialise(S.Client)
        Dim query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        query.OutputList.Add("Vision.SA_CUSTOMER.CUST_NAME")
        Dim sql As String = Nothing
        Assert.That(S.Client.Fenteno.Query.ConvertQueryToSQL(query, sql).Item, [Is].Null)

        Dim designer As New QueryDefinitionForm With {.SQL = sql}
        Dim before = S.Messages.Count
        WhileOpen(Of QueryDefinitionForm, DialogResult)(
            Sub(f) f.BeginInvoke(New MethodInvoker(AddressOf f.cmdOK.PerformClick)),
            Function() designer.ShowDialog())

        Assert.That(designer.Cancelled, [Is].False, String.Join(" / ", S.Messages))
        Assert.That(designer.SQL, Does.Contain("CUST_NAME"))
        Assert.That(designer.Settings, Does.Contain("<QueryDefinitionForm>").And.Not.Contain(vbNullChar))
        Assert.That(S.Messages.Skip(before), [Is].Empty)

        Dim compact = Text.RegularExpressions.Regex.Replace(designer.Settings, ">\s+<", "><")
        compact = Text.RegularExpressions.Regex.Replace(compact, "<(Cell\w+|Node\w+|SelectionDrag)>\w+<", "<$1>FF102030<")
        Dim again As New QueryDefinitionForm With {.SQL = sql, .Settings = compact}
        Dim colours As New List(Of Color)
        WhileOpen(Of QueryDefinitionForm, DialogResult)(
            Sub(f)
                Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim held = GetType(QueryDefinitionControl).GetField("_colours", flags).GetValue(f.ucQueryDefinition)
                colours.AddRange(held.GetType().GetFields(flags).Select(Function(x) CType(x.GetValue(held), Color)))
                f.cmdCancel.PerformClick()
            End Sub,
            Function() again.ShowDialog())
        Assert.That(colours, Has.Count.EqualTo(10).And.All.EqualTo(Color.FromArgb(&HFF102030)), compact)
    End Sub

    ''' <summary>
    ''' A general lookup on a field through the gateway lists the values that its table holds, and
    ''' answers with the one picked.
    ''' </summary>
    <Test>
    Public Sub AGeneralLookupListsAFieldsValuesAndAnswersWithThePickedOne()
        S = LocalSession.LoggedOn()
        CommonUIBase.Initialise(S.Client)
        Dim query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Dim lookup As New csDtoLookup With {.Value = {"", ""}}
        Dim listed As New List(Of String)
        Dim ok = WhileOpen(Of GeneralLookupForm, Boolean)(
            Sub(f)
                For Each item As ListViewItem In f.LvLookup.Items
                    listed.Add(CStr(item.Tag))
                Next
                f.LvLookup.Items(listed.IndexOf("SOUTH")).Selected = True
                f.BeginInvoke(New MethodInvoker(AddressOf f.cmOK.PerformClick))
            End Sub,
            Function() New GeneralLookup(S.Client).Show(query, "SA_CUSTOMER.REGION", lookup))

        Assert.That(ok, [Is].True, String.Join(" / ", S.Messages))
        Assert.That(listed, [Is].EqualTo({"NORTH", "SOUTH"}))
        Assert.That(lookup.Value(0), [Is].EqualTo("SOUTH"))
    End Sub

    ''' <summary>
    ''' The categories tree's list (what FentenoCategoriesControl.DisplayTree puts under each
    ''' product) through the gateway: the catalogue's categories, their tables and each table's
    ''' fields in display order, with the product's SQL on its table (the catalogue as an import of
    ''' Category.xml leaves it). The control itself shows only products other than the primary
    ''' one (its own test below seeds a second).
    ''' </summary>
    <Test>
    Public Sub TheCategoriesListHoldsTheCataloguesCategoriesTablesAndFields()
        S = LocalSession.LoggedOn()
        LocalSession.SqlRun(LocalSession.SERVER & ";Database=" & S.DATABASE,
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('RECEIVABLES', 'AR', '', 'Group', 1, 'Receivables');" &
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('SA_CUSTOMER', 'CU', 'RECEIVABLES', 'Table', 1, 'Customers');" &
            "INSERT INTO lasAG_CatFields (CodePath, TableCode, FieldCode, DisplayOrder, DataType, Description) VALUES ('SA_CUSTOMER.BALANCE', 'SA_CUSTOMER', 'BALANCE', 2, 'CURRENCY', 'Balance');" &
            "INSERT INTO lasAG_CatFields (CodePath, TableCode, FieldCode, DisplayOrder, DataType, Description) VALUES ('SA_CUSTOMER.CUST_NAME', 'SA_CUSTOMER', 'CUST_NAME', 1, 'STRING', 'Name');" &
            "INSERT INTO lasAG_CatSQL (UniqueCode, ProductCode, TableCode, Customized, SeedSQL) VALUES ('Vision/SA_CUSTOMER', 'Vision', 'SA_CUSTOMER', 0, '<SeedSQL>SELECT CUST_NAME FROM SA_CUSTOMER</SeedSQL>')")

        Dim list = S.Dismissing(Function() S.Client.Fenteno.Category.ListGet("Vision", False))

        Assert.That(list, [Is].Not.Null, String.Join(" / ", S.Messages))
        Dim category = list.Item.Single()
        Dim table = category.Item.Single()
        Assert.That({category.CodeUser, category.Description, table.CodeUser, table.Description}, [Is].EqualTo({"AR", "Receivables", "CU", "Customers"}))
        Assert.That(table.Type, [Is].EqualTo(csDtoCategoryTableItem.LS_FENTENO_CATEGORY_TYPE.IS_TABLE))
        Assert.That(table.Fields.Item.Select(Function(f) f.Description & " " & f.DataType.ToString()), [Is].EqualTo({"Name " & csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING.ToString(), "Balance " & csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY.ToString()}))
        Assert.That(table.Alrivik.Item.Single().SeedSQL, [Is].EqualTo("SELECT CUST_NAME FROM SA_CUSTOMER"))
    End Sub

    ''' <summary>
    ''' The categories control, joined to the gateway and its tree drawn, shows each product beside the
    ''' primary one (here "ss4", as a DataLink install leaves it) with the catalogue's category, its
    ''' table and the table's fields in display order below it.
    ''' </summary>
    <Test>
    Public Sub TheCategoriesControlShowsTheSecondProductsCategoryTableAndFields()
        Dim shown As New List(Of String)
        CategoriesControlOnSs4("INSERT INTO lasAG_CatFields (CodePath, TableCode, FieldCode, DisplayOrder, DataType, Description) VALUES ('CA.NAME', 'CA', 'NAME', 2, 'STRING', 'Name');" &
            "INSERT INTO lasAG_CatFields (CodePath, TableCode, FieldCode, DisplayOrder, DataType, Description) VALUES ('CA.CODE', 'CA', 'CODE', 1, 'STRING', 'Code')",
            Sub(control)
                Dim walk As Action(Of TreeNodeCollection, String) = Nothing
                walk = Sub(nodes, above)
                           For Each node As TreeNode In nodes
                               shown.Add(above & node.Text)
                               walk(node.Nodes, above & node.Text & " > ")
                           Next
                       End Sub
                walk(control.tvTables.Nodes, "")
            End Sub)

        Assert.That(shown, [Is].EqualTo({"SS4", "SS4 > AR  Receivables", "SS4 > AR  Receivables > CA  Accounts",
                                         "SS4 > AR  Receivables > CA  Accounts > Code", "SS4 > AR  Receivables > CA  Accounts > Name"}), String.Join(" / ", S.Messages))
    End Sub

    ''' <summary>
    ''' The categories control saves the seed SQL typed for a table of the second product (its table
    ''' node selected, Save clicked) through the gateway: the product's category list read back holds
    ''' the new SQL, marked customised.
    ''' </summary>
    <Test>
    Public Sub TheCategoriesControlSavesATablesSeedSql()
        CategoriesControlOnSs4("INSERT INTO lasAG_CatSQL (UniqueCode, ProductCode, TableCode, Customized, SeedSQL) VALUES ('SS4/CA', 'ss4', 'CA', 0, '<SeedSQL>SELECT CODE, NAME FROM CA</SeedSQL>')",
            Sub(control)
                S.Dismissing(Function()
                                 control.tvTables.SelectedNode = control.tvTables.Nodes(0).Nodes(0).Nodes(0)
                                 control.txSQLstatement.Text = "SELECT CODE, NAME FROM CA ORDER BY NAME"
                                 control.cmSave.PerformClick()
                                 Return True
                             End Function)
            End Sub)

        Dim list = S.Dismissing(Function() S.Client.Fenteno.Category.ListGet("ss4", False))
        Dim seed = list.Item.Single().Item.Single().Alrivik.Item.Single()
        Assert.That({seed.SeedSQL, CStr(seed.Customised)}, [Is].EqualTo({"SELECT CODE, NAME FROM CA ORDER BY NAME", "True"}), String.Join(" / ", S.Messages))
    End Sub

    ''' <summary>
    ''' Seed SQL typed for a table, then one of the table's fields selected, is still saved by Save.
    ''' </summary>
    <Test>
    Public Sub TheCategoriesControlSavesSeedSqlTypedBeforeAFieldOfTheTableIsSelected()
        CategoriesControlOnSs4("INSERT INTO lasAG_CatFields (CodePath, TableCode, FieldCode, DisplayOrder, DataType, Description) VALUES ('CA.CODE', 'CA', 'CODE', 1, 'STRING', 'Code');" &
            "INSERT INTO lasAG_CatSQL (UniqueCode, ProductCode, TableCode, Customized, SeedSQL) VALUES ('SS4/CA', 'ss4', 'CA', 0, '<SeedSQL>SELECT CODE FROM CA</SeedSQL>')",
            Sub(control)
                S.Dismissing(Function()
                                 Dim table = control.tvTables.Nodes(0).Nodes(0).Nodes(0)
                                 control.tvTables.SelectedNode = table
                                 control.txSQLstatement.Text = "SELECT CODE FROM CA ORDER BY CODE"
                                 control.tvTables.SelectedNode = table.Nodes(0)
                                 control.cmSave.PerformClick()
                                 Return True
                             End Function)
            End Sub)

        Dim list = S.Dismissing(Function() S.Client.Fenteno.Category.ListGet("ss4", False))
        Dim seed = list.Item.Single().Item.Single().Alrivik.Item.Single()
        Assert.That(seed.SeedSQL, [Is].EqualTo("SELECT CODE FROM CA ORDER BY CODE"), String.Join(" / ", S.Messages))
    End Sub

    ''' <summary>
    ''' The categories control on a form, joined to a session with the second product "ss4" whose
    ''' catalogue holds the category AR (Receivables) with its table CA (Accounts) and the rows of
    ''' MoreSql, its tree drawn; then handed to Work.
    ''' </summary>
    Private Sub CategoriesControlOnSs4(ByVal MoreSql As String, ByVal Work As Action(Of FentenoCategoriesControl))
        S = LocalSession.LoggedOn("ss4")
        LocalSession.SqlRun(LocalSession.SERVER & ";Database=" & S.DATABASE,
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('RECEIVABLES', 'AR', '', 'Group', 1, 'Receivables');" &
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('CA', 'CA', 'RECEIVABLES', 'Table', 1, 'Accounts');" &
            MoreSql)
        CommonUIBase.Initialise(S.Client)
        Using form As New Form, control As New FentenoCategoriesControl
            form.Controls.Add(control)
            form.Show()
            control.Initialize(S.Client)
            S.Dismissing(Function()
                             control.DisplayTree()
                             Return True
                         End Function)
            Work(control)
        End Using
    End Sub

    ''' <summary>The product picker lists the engine's products and answers with the one picked.</summary>
    <Test>
    Public Sub TheProductPickerListsTheProductsAndAnswersWithThePickedOne()
        S = LocalSession.LoggedOn()
        CommonUIBase.Initialise(S.Client)
        Dim listed As New List(Of String)
        Dim code As String = ""
        Dim ok = WhileOpen(Of ProductLookupForm, Boolean)(
            Sub(f)
                Dim products = CType(f.Controls.Find("lvProducts", True)(0), ListView)
                For Each item As ListViewItem In products.Items
                    listed.Add(CStr(item.Tag))
                Next
                products.Items(0).Selected = True
                Dim ok1 = CType(f.Controls.Find("cmOK", True)(0), Button)
                f.BeginInvoke(New MethodInvoker(AddressOf ok1.PerformClick))
            End Sub,
            Function() New ProductLookup(S.Client).Show(code))

        Assert.That(ok, [Is].True, String.Join(" / ", S.Messages))
        Assert.That(listed, Has.Member("Vision"))
        Assert.That(code, [Is].EqualTo(listed(0)))
    End Sub

End Class
