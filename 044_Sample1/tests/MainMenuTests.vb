Imports System.Reflection
Imports Sample1
Imports Sample1.Agora.WS

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MainMenuTests

    ''' <summary>
    ''' Runs a UI action and closes every message box the program shows meanwhile, returning their texts.
    ''' </summary>
    Private Shared Function CloseMessages(ByVal Action As Action) As List(Of String)
        Dim Messages As New List(Of String)
        Using Tick As New Timer With {.Interval = 100}
            AddHandler Tick.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If f.GetType().Name = "MessageBoxForm" Then
                            Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            Messages.Add(If(Text Is Nothing, f.Text, CStr(Text.GetValue(f))))
                            f.Close()
                        End If
                    Next
                End Sub
            Tick.Start()
            Action()
        End Using
        Return Messages
    End Function

    <Test>
    Public Sub SessionStartAgainstAnUnreachableServiceShowsTheErrorAndKeepsTheSamplesLocked()
        Using fm As New MainMenu
            fm.Show()
            Assert.That(fm.cbWebServiceURL.Text, [Is].EqualTo(mdSample.Fenteno.Url))
            ' Nothing listens on the discard port of the loopback address.
            fm.cbWebServiceURL.Text = "http://127.0.0.1:9/Agora.WS/Alrivik.asmx"

            Dim Messages = CloseMessages(Sub() fm.cmSessionStart.PerformClick())

            Assert.That(mdSample.Fenteno.Url, [Is].EqualTo("http://127.0.0.1:9/Agora.WS/Alrivik.asmx"))
            Assert.That(Messages.Count, [Is].EqualTo(1))
            ' The service call's own failure is shown, e.g. "Error: ConnectFailure (Connection refused)".
            Assert.That(Messages(0), Does.Contain("refused"))
            Assert.That(fm.LbVersionBuild.Text, [Is].EqualTo("Version unknown"))
            Assert.That(fm.txSessionID.Text, [Is].Empty)
            Assert.That(fm.gbSamples.Enabled, [Is].False)
            Assert.That(fm.cmSessionStart.Enabled, [Is].True)
        End Using
    End Sub

    ''' <summary>
    ''' Closing the menu, with no session started, while the service can't be reached: an error in
    ''' the form's event handlers reaches the window's thread exception handler.
    ''' </summary>
    <Test>
    Public Sub ClosingWithoutASessionWhileTheServiceIsUnreachable()
        Dim Errors As New List(Of Exception)
        Dim Handler As Threading.ThreadExceptionEventHandler = Sub(s, e) Errors.Add(e.Exception)
        AddHandler Application.ThreadException, Handler
        Try
            Using fm As New MainMenu
                fm.Show()
                mdSample.Fenteno.Url = "http://127.0.0.1:9/Agora.WS/Alrivik.asmx"
                Assert.That(CloseMessages(Sub() fm.Close()), [Is].Empty)
            End Using
        Finally
            RemoveHandler Application.ThreadException, Handler
        End Try
        Assert.That(Errors, [Is].Empty)
    End Sub

    ''' <summary>
    ''' The web service (036) served here behind the licence gate, as 036's own tests serve it: the
    ''' sample database with its user ANNA, and the served copy's workers prepared by PassedGate.
    ''' </summary>
    <Test>
    Public Sub SessionWithAQuery()
        Dim Local = Global.Agora.WS.Tests.LocalSession.Start()
        Try
            ' The super user that every worker logs on as at its start.
            Local.SuperUserCreate()
            Using Service As New Global.Agora.WS.Tests.WebService(GetType(Global.Agora.WS.Tests.PassedGate)), fm As New MainMenu
                fm.Show()
                fm.cbWebServiceURL.Text = Service.Url & "/Alrivik.asmx"
                fm.txUserCode.Text = "ANNA"
                fm.txUserPassword.Text = "secret1"

                Assert.That(CloseMessages(Sub() fm.cmSessionStart.PerformClick()), [Is].Empty, Service.GateLog)
                Assert.That(fm.txSessionID.Text, [Is].Not.Empty)
                Assert.That(fm.gbSamples.Enabled, [Is].True)

                Using Sample As New wnSample1
                    Sample.Show()
                    Sample.TxSQL.Text = "SET QUERYMODE DETAIL_REPORT" & vbLf & "SELECT [Vision.SA_CUSTOMER.CUST_CODE] FROM [Vision.SA_CUSTOMER] ORDER BY 1 ASC"
                    Assert.That(CloseMessages(Sub() Sample.cmSqlExecute.PerformClick()), [Is].Empty)
                    Assert.That(Sample.lvResults.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text), [Is].EqualTo({"C001", "C002", "C003"}))
                    CloseMessages(Sub() Sample.Close())
                End Using

                Assert.That(CloseMessages(Sub() fm.cmSessionEnd.PerformClick()), [Is].Empty)
                Assert.That(fm.gbSamples.Enabled, [Is].False)
                Assert.That(fm.cmSessionStart.Enabled, [Is].True)
            End Using
        Finally
            Local.Stop()
        End Try
    End Sub

    <Test>
    Public Sub QueryHelpersAppendFiltersAndOutputsInOrder()
        Dim Query As New csDtoQueryItem

        mdSample.FilterAdd(Query, "DbC", "PK1", "")
        mdSample.FilterAdd(Query, "/LA/AccCde", "10000", "65000")
        mdSample.OutputAdd(Query, "/LA/AccCde")
        Assert.That(Query.OutputList.UseFormats, [Is].False)
        mdSample.OutputAdd(Query, "/LA/TrnDte", LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "yyyy/MM/dd")

        Assert.That(Query.FilterList.Item.Select(Function(f) f.CodePath), [Is].EqualTo({"DbC", "/LA/AccCde"}))
        Assert.That(Query.FilterList.Item(1).Value, [Is].EqualTo({"10000", "65000"}))
        Assert.That(Query.OutputList.Item.Select(Function(o) o.CodePath), [Is].EqualTo({"/LA/AccCde", "/LA/TrnDte"}))
        Assert.That(Query.OutputList.Item(0).Index, [Is].EqualTo(1S))
        Assert.That(Query.OutputList.Item(0).SortMode, [Is].EqualTo(LS_QUERY_OUTPUT_SORT.IS_ASCENDING))
        ' One formatted column marks the whole list.
        Assert.That(Query.OutputList.UseFormats, [Is].True)
    End Sub
End Class
