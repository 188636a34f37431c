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
