Imports System.Reflection
Imports Sample2

''' <summary>
''' The sample's main menu under Xvfb: session start through the gateway in local mode, which
''' passes the engine's development-key gate the placeholder key and is refused there.
''' </summary>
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
    Public Sub ALocalSessionStartIsRefusedAtTheEnginesGateAndTheSamplesStayLocked()
        Using fm As New MainMenu
            fm.Show()
            Assert.That(fm.cbWebServiceURL.Text, [Is].EqualTo("LocalClient"))
            Assert.That(mdSample.BusinessUnit, [Is].EqualTo("PK1"))

            Dim Messages = CloseMessages(Sub() fm.cmSessionStart.PerformClick())

            ' The engine's refusal of the placeholder key that the gateway passes.
            Assert.That(Messages, Has.Some.Contains("development key"), String.Join(" / ", Messages))
            Assert.That(mdSample.oAgora.System.SessionActive, [Is].False)
            Assert.That(mdSample.oAgora.LocalClient, [Is].Null)
            Assert.That(fm.txSessionID.Text, [Is].Empty)
            Assert.That(fm.gbSamples.Enabled, [Is].False)
            Assert.That(fm.cmSessionStart.Enabled, [Is].True)
            CloseMessages(Sub() fm.Close())
        End Using
    End Sub

    ''' <summary>
    ''' The sample's main path against the web service (036) served here behind the licence gate, as
    ''' 036's own tests serve it: session start through the gateway in web-service mode, the logon
    ''' dialog (011) filled with the test database's user, SQL run in the first sample, session end.
    ''' </summary>
    <Test>
    Public Sub ASessionAgainstTheServiceLogsOnAndRunsSqlInTheFirstSample()
        Dim Local = Global.Agora.WS.Tests.LocalSession.Start()
        Try
            ' The super user that every worker logs on as at its start.
            Local.SuperUserCreate()
            Using Service As New Global.Agora.WS.Tests.WebService(GetType(Global.Agora.WS.Tests.PassedGate)), fm As New MainMenu
                fm.Show()
                fm.cbWebServiceURL.Text = Service.Url
                Dim Messages As New List(Of String), Filled As Integer
                Using Tick As New Timer With {.Interval = 100}
                    AddHandler Tick.Tick,
                        Sub()
                            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                If f.GetType().Name = "UserLogonForm" AndAlso f.Visible AndAlso Filled > 0 Then
                                    ' A dialog that the logon left open is closed after a while.
                                    Filled += 1
                                    If Filled > 100 Then
                                        Messages.Add("Logon left open")
                                        f.Close()
                                    End If
                                ElseIf f.GetType().Name = "UserLogonForm" AndAlso f.Visible Then
                                    Filled = 1
                                    f.Controls.Find("txUserCode", True)(0).Text = "ANNA"
                                    f.Controls.Find("txUserPassword", True)(0).Text = "secret1"
                                    f.BeginInvoke(New MethodInvoker(AddressOf CType(f.Controls.Find("cmOK", True)(0), Button).PerformClick))
                                ElseIf f.GetType().Name = "MessageBoxForm" Then
                                    Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                    Messages.Add(f.Text & ": " & If(Text Is Nothing, "", CStr(Text.GetValue(f))))
                                    f.Close()
                                End If
                            Next
                        End Sub
                    Tick.Start()
                    fm.cmSessionStart.PerformClick()
                End Using
                Assert.That(Messages, [Is].Empty, Service.GateLog)
                Assert.That(fm.txSessionID.Text, [Is].Not.Empty)
                Assert.That(fm.gbSamples.Enabled, [Is].True)

                Using Sample As New wnSample1
                    Sample.Show()
                    Sample.TxSQL.Text = "SET QUERYMODE DETAIL_REPORT" & vbLf & "SELECT [Vision.SA_CUSTOMER.CUST_CODE] FROM [Vision.SA_CUSTOMER] ORDER BY 1 ASC"
                    Assert.That(CloseMessages(Sub() Sample.cmExecuteSQL.PerformClick()), [Is].Empty)
                    Assert.That(Sample.lvResults.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text), [Is].EqualTo({"C001", "C002", "C003"}))
                    CloseMessages(Sub() Sample.Close())
                End Using

                Assert.That(CloseMessages(Sub() fm.cmSessionEnd.PerformClick()), [Is].Empty)
                Assert.That(mdSample.oAgora.System.SessionActive, [Is].False)
                Assert.That(fm.gbSamples.Enabled, [Is].False)
                CloseMessages(Sub() fm.Close())
            End Using
        Finally
            Local.Stop()
            ' The sample's one gateway stays in web-service mode after its session: the other tests get a fresh one, as at the program's start.
            mdSample.oAgora = New Agora.Gateway.csAgora
        End Try
    End Sub

    <Test>
    Public Sub ABlankBusinessUnitFallsBackToPK1()
        Using fm As New MainMenu
            fm.Show()
            fm.TxTestBusinessUnit.Text = "  DEM "
            Assert.That(mdSample.BusinessUnit, [Is].EqualTo("DEM"))
            fm.TxTestBusinessUnit.Text = "   "
            Assert.That(mdSample.BusinessUnit, [Is].EqualTo("PK1"))
            CloseMessages(Sub() fm.Close())
        End Using
    End Sub

End Class
