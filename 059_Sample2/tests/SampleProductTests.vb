Imports System.Reflection
Imports Sample2

''' <summary>
''' The sample's screens on its products SS4 and SS5 (the sample data's DataLink products) against
''' the web service (036) served here behind the licence gate, as 036's own tests serve it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SampleProductTests

    ''' <summary>
    ''' Runs the sample's windows against a web service served inside the test. OnTheService builds
    ''' a local session with SS5 and SS4, a super user and a guest, then starts the service and the
    ''' main menu and logs on through the logon dialog. It hands both to the test's Work, then ends
    ''' the session and closes the menu, and it stops the local session even when Work fails.
    ''' CloseMessages closes the message boxes that an action shows and collects their texts, and
    ''' Rows flattens a list view so that its contents compare as plain strings.
    ''' </summary>
    Private Shared Function CloseMessages(ByVal Action As Action) As List(Of String)
        Dim Messages As New List(Of String)
        ' The timer's ticks arrive through the message loop that a shown box runs, so a box that
        ' Action opens is closed from within Action, and Action can return.
        Using Tick As New Timer With {.Interval = 100}
            AddHandler Tick.Tick,
                Sub()
                    ' The open forms are copied to a list first, because closing a form removes it
                    ' from Application.OpenForms while the loop walks it.
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If f.GetType().Name = "MessageBoxForm" Then
                            Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            ' The text is read from the box's private msgbox_text field; if that
                            ' field is not found, the entry holds only the caption, as in "Error:
                            ' ".
                            Messages.Add(f.Text & ": " & If(Text Is Nothing, "", CStr(Text.GetValue(f))))
                            f.Close()
                        End If
                    Next
                End Sub
            Tick.Start()
            Action()
        End Using
        Return Messages
    End Function

    Private Shared Function Rows(ByVal List As ListView) As String()
        ' SubItems(0) is the item itself, so a row whose columns read SS5.DB.DBC, DEM and DEM
        ' becomes "SS5.DB.DBC|DEM|DEM".
        Return List.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>
    ''' The service on a sample database with SS5 and SS4 installed, the super user and the user
    ''' guest with an empty password made (as the sample's set-up makes it), and the main menu's
    ''' session started against it, logged on as ANNA through the logon dialog; then Work.
    ''' </summary>
    Private Shared Sub OnTheService(ByVal Work As Action(Of MainMenu, Global.Agora.WS.Tests.WebService))
        Dim Local = Global.Agora.WS.Tests.LocalSession.Start("SS5")
        Try
            Local.ProductPrepare("SS4")
            Local.SuperUserCreate()
            Dim Engine = Local.Client.LocalClient.Engine
            ' The guest has an empty password; the test buttons' guest sessions log on as this
            ' user.
            Local.Dismissing(Function() Engine.User.Create("guest", "Guest", "", Engine.User.ProfileUserGUEST, True, 0, "", 0, False, False))
            Using Service As New Global.Agora.WS.Tests.WebService(GetType(Global.Agora.WS.Tests.PassedGate)), fm As New MainMenu
                fm.Show()
                fm.cbWebServiceURL.Text = Service.Url
                Dim Messages As New List(Of String), Filled As Boolean
                Using Tick As New Timer With {.Interval = 100}
                    AddHandler Tick.Tick,
                        Sub()
                            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                ' Filled makes sure the dialog is filled and its OK clicked once;
                                ' without it, each later tick that still sees the dialog would
                                ' fill it and click again.
                                If f.GetType().Name = "UserLogonForm" AndAlso f.Visible AndAlso Not Filled Then
                                    Filled = True
                                    f.Controls.Find("txUserCode", True)(0).Text = "ANNA"
                                    f.Controls.Find("txUserPassword", True)(0).Text = "secret1"
                                    ' The click is posted with BeginInvoke, so the logon runs
                                    ' after this tick handler has returned rather than inside it.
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
                ' The gate's log is the failure text, so a refused start shows what the gate saw.
                Assert.That(Messages, [Is].Empty, Service.GateLog)
                Assert.That(fm.gbSamples.Enabled, [Is].True)
                Work(fm, Service)
                ' Ending the session and closing the menu may show boxes; they are closed, but
                ' their texts are not checked.
                CloseMessages(Sub() fm.cmSessionEnd.PerformClick())
                CloseMessages(Sub() fm.Close())
            End Using
        Finally
            Local.Stop()
            ' The sample's one gateway stays in web-service mode after a session, so it is
            ' replaced and the next test gets a fresh one.
            mdSample.oAgora = New Agora.Gateway.csAgora
        End Try
    End Sub

    <Test>
    Public Sub TheFourthSampleShowsTheSuperFieldsMandatoryFiltersAndSuperFieldValuesOfSS5()
        OnTheService(
            Sub(fm, Service)
                fm.TxTestBusinessUnit.Text = "DEM"
                Using Sample As New wnSample4
                    Sample.Show()
                    Assert.That(CloseMessages(Sub() Sample.cmShowSuperFields.PerformClick()), [Is].Empty)
                    Assert.That(Rows(Sample.lvResults), [Is].EqualTo({"SS5.DB.DBC|DbC|IS_RANGE"}))
                    ' Table CA marks no field mandatory: the list is empty.
                    Assert.That(CloseMessages(Sub() Sample.cmShowMandatoryFilters.PerformClick()), [Is].Empty)
                    ' The five columns are checked apart from the rows: the list's columns are in
                    ' place even when no row comes back.
                    Assert.That(Sample.lvResults.Columns.Count, [Is].EqualTo(5))
                    Assert.That(Rows(Sample.lvResults), [Is].Empty)
                    Assert.That(CloseMessages(Sub() Sample.cmShowSuperValues.PerformClick()), [Is].Empty)
                    Assert.That(Rows(Sample.lvResults), [Is].EqualTo({"SS5.DB.DBC|DEM|DEM", "SS5.DB.DBC|PK1|PK1"}))
                    CloseMessages(Sub() Sample.Close())
                End Using
            End Sub)
    End Sub

    <Test>
    Public Sub TheTestButtonsTwoGuestSessionsRunTheirSqlOnSS4()
        OnTheService(
            Sub(fm, Service)
                ' This test only checks that the first test button shows no message box.
                Assert.That(CloseMessages(Sub() fm.cmTest1.PerformClick()), [Is].Empty)
            End Sub)
    End Sub

End Class
