Imports System.Reflection
Imports Agora.Gateway.LoadTester

''' <summary>
''' The load tester's run of several worker testers, each its own frmMain on a thread of its own,
''' against a service address on the loopback address, under Xvfb.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LoadTesterTests

    ''' <summary>A port on 127.0.0.1 on which nothing listens.</summary>
    Private Shared Function ClosedPort() As Integer
        Dim l As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, System.Net.IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    ''' <summary>The message-box texts shown meanwhile are closed and collected.</summary>
    Private Shared Sub CloseMessages(ByVal Messages As List(Of String))
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                SyncLock Messages
                    Messages.Add(If(Text Is Nothing, f.Text, CStr(Text.GetValue(f))))
                End SyncLock
                ' Closed on the thread that owns it: a window is never handled from another thread.
                If Not f.IsDisposed Then f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
            End If
        Next
    End Sub

    <Test, Timeout(120000)>
    Public Sub ABoundedRunOfThreeTestersEndsByItselfAndTheSupervisorStopsThem()
        Dim Messages As New List(Of String)
        Dim Url = "http://127.0.0.1:" & ClosedPort() & "/Agora.WS/Alrivik.asmx"
        Dim fm As New frmMain
        fm.Show()
        fm.cbWebServiceURL.Text = Url
        fm.txThreadCount.Text = "3"
        fm.TxDelay.Text = "10"

        fm.SSTab1.SelectedTab = fm.TabPage10
        Application.DoEvents()
        fm.cmStartThreads.PerformClick()

        Dim Testers As New List(Of frmMain)
        Dim Deadline = Now.AddSeconds(60)
        Do While Now < Deadline AndAlso Testers.Count < 3
            Application.DoEvents()
            CloseMessages(Messages)
            Threading.Thread.Sleep(50)
            Testers = Application.OpenForms.OfType(Of frmMain)().Where(Function(f) f IsNot fm).ToList()
        Loop
        Assert.That(Testers.Count, [Is].EqualTo(3))
        Assert.That(fm.cmStopThread.Visible, [Is].True)
        Assert.That(Testers.Select(Function(t) t.cbWebServiceURL.Text).Distinct(), [Is].EqualTo({Url}))

        ' Each tester's loop ends by itself: its session start is refused and no query can run.
        Deadline = Now.AddSeconds(60)
        Do While Now < Deadline AndAlso Testers.Any(Function(t) Not t.cmStart.Enabled)
            Application.DoEvents()
            CloseMessages(Messages)
            Threading.Thread.Sleep(50)
        Loop
        Assert.That(Testers.All(Function(t) t.cmStart.Enabled), [Is].True, String.Join(" / ", Messages))
        Assert.That(Testers.All(Function(t) t.txSessionID.Text = ""), [Is].True)
        ' The service call's own failure, once a tester.
        Assert.That(Messages.Where(Function(m) m.Contains("refused")).Count, [Is].GreaterThanOrEqualTo(3), String.Join(" / ", Messages))

        Dim Stopper As New Timer With {.Interval = 100}
        AddHandler Stopper.Tick, Sub() CloseMessages(Messages)
        Stopper.Start()
        fm.cmStopThread.PerformClick()
        Stopper.Dispose()
        Assert.That(fm.IsDisposed OrElse Not fm.Visible, [Is].True)
        ' Only testers with a session still open are ended and closed by the supervisor; these had none.
        Assert.That(Testers.Where(Function(t) Not t.IsDisposed AndAlso t.Visible).Count(), [Is].EqualTo(3))
        For Each t In Testers
            t.Invoke(New Action(AddressOf t.Close))
        Next
    End Sub

End Class
