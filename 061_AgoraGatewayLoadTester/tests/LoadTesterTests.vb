Imports System.Reflection
Imports Agora.Gateway.LoadTester

''' <summary>
''' The load tester's supervisor run of three worker testers against the web service (036) served on
''' 127.0.0.1 behind the licence gate, as 036's own tests serve it (the sample database with its user
''' ANNA, the served copy's workers prepared by PassedGate). The testers' windows are made and drawn
''' on this thread; their query loops run on threads of their own until the supervisor stops them.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LoadTesterTests

    ''' <summary>The message boxes shown meanwhile, on any thread, are closed and collected.</summary>
    Private Shared Sub CloseMessages(ByVal Messages As List(Of String))
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso Not f.IsDisposed Then
                Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim Message = f.Text & ": " & If(Text Is Nothing, "", CStr(Text.GetValue(f)))
                If Not Messages.Contains(Message) Then Messages.Add(Message)
                ' Closed on the thread that owns it.
                f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
            End If
        Next
    End Sub

    ''' <summary>Work on this thread, with any message box it opens closed and collected.</summary>
    Private Shared Sub Dismissing(ByVal Messages As List(Of String), ByVal Work As MethodInvoker)
        Using Tick As New Timer With {.Interval = 100}
            AddHandler Tick.Tick, Sub() CloseMessages(Messages)
            Tick.Start()
            Work()
        End Using
    End Sub

    ''' <summary>The service's worker limits (Admin.asmx AdminTuneSet), kept in its user's registry store.</summary>
    Private Shared Function Tune(ByVal Service As WebService, ByVal Max As Integer, ByVal Balance As Integer) As String
        Const Ns As String = "http://www.renverex.example/Agora.WS/Admin"
        Return Service.Post("Admin.asmx", Ns, "AdminTuneSet",
            "<Password></Password><pSessionControl><WorkersLimitMax>" & Max & "</WorkersLimitMax><WorkersLimitBalance>" & Balance &
            "</WorkersLimitBalance><SessionTimeOutInMinutes>" & Global.Agora.WS.Manager.csSessionControl.LS_SESSION_TIMEOUT_MINUTES & "</SessionTimeOutInMinutes></pSessionControl>").GetElementsByTagName("AdminTuneSetResult", Ns).Cast(Of XmlNode)().Select(Function(n) n.InnerText).FirstOrDefault()
    End Function

    <Test, Timeout(180000)>
    Public Sub ThreeTestersRunQueriesOnTheirOwnThreadsUntilTheSupervisorStopsThem()
        Const Sql As String = "SET QUERYMODE DETAIL_REPORT" & vbLf & "SELECT [Vision.SA_CUSTOMER.CUST_CODE] FROM [Vision.SA_CUSTOMER] ORDER BY 1 ASC"
        Dim Messages As New List(Of String)
        Dim Local = Global.Agora.WS.Tests.LocalSession.Start()
        Try
            ' The super user that every served worker logs on as at its start.
            Local.SuperUserCreate()
            Using Service As New WebService(GetType(Global.Agora.WS.Tests.PassedGate))
                ' The service tuned, as its admin tool's settings tune it, to the two workers that
                ' stand past the licence gate: a third would meet the gate and fail its session.
                Assert.That(Tune(Service, 2, 2), [Is].EqualTo("true"), Service.GateLog)
                Try
                    Dim fm As New frmMain
                    fm.Show()
                    fm.cbWebServiceURL.Text = Service.Url & "/Alrivik.asmx"
                    fm.TxUserCode.Text = "ANNA"
                    fm.TxUserPassword.Text = "secret1"
                    fm.txThreadCount.Text = "3"
                    fm.TxDelay.Text = "10"
                    For Each Query In {fm.TxQuery1, fm.TxQuery2, fm.TxQuery3, fm.TxQuery4, fm.TxQuery5, fm.TxQuery6, fm.TxQuery7, fm.TxQuery8}
                        Query.Text = Sql
                    Next
                    ' The supervisor's own session and logon first: the service fills its product cache at
                    ' its first logon, and logons that meet before that cache is filled fail there (057).
                    Dismissing(Messages, AddressOf fm.cmSessionStart.PerformClick)
                    Assert.That(fm.cmSessionEnd.Enabled, [Is].True, String.Join(" / ", Messages) & Service.GateLog)
                    Dismissing(Messages, AddressOf fm.cmSessionEnd.PerformClick)

                    fm.tabQueries.SelectedTab = fm.tpOther
                    Application.DoEvents()
                    fm.cmStartThreads.PerformClick()

                    Dim Testers = Application.OpenForms.OfType(Of frmMain)().Where(Function(f) f IsNot fm).ToList()
                    Assert.That(Testers.Count, [Is].EqualTo(3))
                    Assert.That(fm.cmStopThread.Visible, [Is].True)
                    Assert.That(Testers.Select(Function(t) t.cbWebServiceURL.Text).Distinct(), [Is].EqualTo({fm.cbWebServiceURL.Text}))

                    ' While the loops start their sessions (each shows its id in a text box, which measures
                    ' its text on the loop's thread), this thread draws nothing: Mono's drawing library
                    ' takes no two threads at once.
                    Dim Deadline = Now.AddSeconds(30)
                    Do While Now < Deadline AndAlso Testers.Any(Function(t) t.txSessionID.Text = "")
                        Threading.Thread.Sleep(20)
                    Loop

                    ' A bounded run: each tester's own session answers five queries (its bar moves once a query).
                    Deadline = Now.AddSeconds(90)
                    Do While Now < Deadline AndAlso Messages.Count = 0 AndAlso Testers.Any(Function(t) t.pgBar.Value < 5)
                        Application.DoEvents()
                        CloseMessages(Messages)
                        Threading.Thread.Sleep(20)
                    Loop
                    Assert.That(Messages, [Is].Empty, Service.GateLog)
                    Assert.That(Testers.All(Function(t) t.pgBar.Value >= 5), [Is].True)
                    Dim Sessions = Testers.Select(Function(t) t.txSessionID.Text).ToList()
                    Assert.That(Sessions.Distinct().Count(), [Is].EqualTo(3))
                    Assert.That(Sessions, [Has].None.Empty)

                    ' The supervisor stops every loop, ends each tester's session and closes it, then itself.
                    Dismissing(Messages, AddressOf fm.cmStopThread.PerformClick)
                    Assert.That(Messages, [Is].Empty)
                    Assert.That(fm.IsDisposed OrElse Not fm.Visible, [Is].True)
                    Assert.That(Testers.All(Function(t) t.IsDisposed OrElse Not t.Visible), [Is].True)
                    Assert.That(Testers.All(Function(t) t.cmStart.Enabled AndAlso t.txSessionID.Text = ""), [Is].True)
                Finally
                    Tune(Service, Global.Agora.WS.Manager.csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_MAX, Global.Agora.WS.Manager.csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_BALANCE)
                End Try
            End Using
        Finally
            Local.Stop()
        End Try
    End Sub

End Class
