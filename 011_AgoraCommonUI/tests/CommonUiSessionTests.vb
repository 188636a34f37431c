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
    ''' (The designer's own grids are filled from the engine's mandatory-filter enumeration, which
    ''' the engine does not hold yet.)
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
