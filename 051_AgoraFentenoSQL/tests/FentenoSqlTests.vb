Imports Agora.Engine
Imports Agora.Fenteno.SQL

''' <summary>
''' The query tool's control on a gateway session in local mode, behind the engine's licence gate
''' on the sample database (LocalSession, shared with 018's and 011's tests), shown under Xvfb.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FentenoSqlTests

    Private S As LocalSession
    Private Host As Form

    <TearDown>
    Public Sub SessionStop()
        If Host IsNot Nothing Then Host.Close()
        Host = Nothing
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    ''' <summary>The control as a host shows it: the SQL editor on a form, adopted session.</summary>
    Private Function Editor(ByVal Sql As String, ByRef Tool As clsCommon) As UCSQLEditor
        S = LocalSession.LoggedOn()
        Tool = New clsCommon
        Assert.That(Tool.AgoraLogon(CObj(S.Client)), [Is].True)
        Dim Ctl = CType(Tool.pUserCtrlSQLEditor, UCSQLEditor)
        Host = New Form With {.Size = New Size(800, 600)}
        Ctl.Dock = DockStyle.Fill
        Host.Controls.Add(Ctl)
        Host.Show()
        Application.DoEvents()
        Ctl.EditCtrl.Text = Sql
        Return Ctl
    End Function

    Private Function SampleSql() As String
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_NAME")
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "SOUTH", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Sql As String = Nothing
        Assert.That(S.Client.Fenteno.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)
        Return Sql
    End Function

    ''' <summary>The editor's Fenteno SQL runs on the engine and its rows fill the grid.</summary>
    <Test>
    Public Sub TheEditorRunsAFentenoSqlIntoTheGrid()
        Dim Tool As clsCommon = Nothing
        Dim Ctl = Editor("", Tool)
        Ctl.EditCtrl.Text = SampleSql()
        S.Dismissing(Function()
                         Tool.ExecuteSQL()
                         Return True
                     End Function)
        Dim Sheet = Ctl.FpSpreadOutput.Sheets(0)
        Assert.That(Sheet.RowCount, [Is].EqualTo(1), String.Join(" / ", S.Messages))
        Assert.That(Sheet.Cells(0, 0).Value, [Is].EqualTo("Birch Supplies"))
    End Sub

    ''' <summary>
    ''' With parameters shown, the editor asks for the SQL's @name in its dialog, puts the value in
    ''' as a quoted literal and runs the SQL on the engine.
    ''' </summary>
    <Test>
    Public Sub TheEditorAsksForAParameterAndRunsTheSql()
        Dim Tool As clsCommon = Nothing
        Dim Ctl = Editor("", Tool)
        Ctl.EditCtrl.Text = SampleSql().Replace("'SOUTH'", "@Region")
        Tool.pShowParameters = True
        Dim Asked As New List(Of String)
        Dim Ticker As New Timer With {.Interval = 200}
        AddHandler Ticker.Tick, Sub()
                                    For Each F As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                        Dim Params = TryCast(F, frmParams)
                                        If Params Is Nothing Then
                                            If F IsNot Host Then F.Close()
                                            Continue For
                                        End If
                                        Asked.Add(CStr(Params.dgvParams.Rows(0).Cells(0).Value))
                                        Params.dgvParams.Rows(0).Cells(1).Value = "SOUTH"
                                        Params.btnOK.PerformClick()
                                    Next
                                End Sub
        Ticker.Start()
        Try
            Tool.ExecuteSQL()
        Finally
            Ticker.Dispose()
            Tool.pShowParameters = False
        End Try
        Assert.That(Asked, [Is].EqualTo({"@Region"}))
        Dim Sheet = Ctl.FpSpreadOutput.Sheets(0)
        Assert.That(Sheet.RowCount, [Is].EqualTo(1))
        Assert.That(Sheet.Cells(0, 0).Value, [Is].EqualTo("Birch Supplies"))
    End Sub

    ''' <summary>
    ''' A SQL that asks for debug itself gets the database SQL the engine ran back in the SQLDebug
    ''' event; the editor's own appended SET DEBUG ON alone raises none.
    ''' </summary>
    <Test>
    Public Sub SetDebugOnHandsBackTheDatabaseSql()
        Dim Tool As clsCommon = Nothing
        Dim Ctl = Editor("", Tool)
        Dim Ran As New List(Of String)
        AddHandler Tool.SQLDebug, Sub(sender, e, Sql) Ran.Add(Sql)
        Ctl.EditCtrl.Text = SampleSql()
        S.Dismissing(Function()
                         Tool.ExecuteSQL()
                         Return True
                     End Function)
        Assert.That(Ran, [Is].Empty)
        Ctl.EditCtrl.Text = SampleSql() & vbCrLf & "SET DEBUG ON"
        S.Dismissing(Function()
                         Tool.ExecuteSQL()
                         Return True
                     End Function)
        Assert.That(Ran.Count, [Is].EqualTo(1), String.Join(" / ", S.Messages))
        Assert.That(Ran(0), Does.Contain("SELECT").IgnoreCase)
        Assert.That(Ctl.FpSpreadOutput.Sheets(0).Cells(0, 0).Value, [Is].EqualTo("Birch Supplies"))
    End Sub

    ''' <summary>
    ''' SQL the engine refuses is not run: its feedback is shown in a message box, and the grid
    ''' keeps what it held.
    ''' </summary>
    <Test>
    Public Sub TheEnginesFeedbackIsShownAndTheGridKept()
        Dim Tool As clsCommon = Nothing
        Dim Ctl = Editor("SELECT [NO_SUCH_FIELD] FROM [NO_SUCH_TABLE]", Tool)
        Dim Before = Ctl.FpSpreadOutput.Sheets(0).RowCount
        S.Dismissing(Function()
                         Tool.ExecuteSQL()
                         Return True
                     End Function)
        Assert.That(S.Messages.Count, [Is].GreaterThan(0))
        Assert.That(Ctl.FpSpreadOutput.Sheets(0).RowCount, [Is].EqualTo(Before))
    End Sub

End Class
