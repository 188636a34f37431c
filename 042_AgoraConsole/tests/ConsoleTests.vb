Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' The Vision Console's jobs: its explorer window started by its own Main on a UI thread of its
''' own, with the tree from a setup file listing the tests' console application; File New, Open
''' and Save; Manage Console Applications from Installed.vcal; and an automation task run by the
''' program itself in a process of its own. The client settings store and install folder are
''' those the setup leaves (018's LocalSession); the engine's key check stays closed.
''' </summary>
<TestFixture()>
Public Class ConsoleTests

    Private Shared ReadOnly BinDir As String = TestContext.CurrentContext.TestDirectory
    Private Shared ReadOnly LsSystem As Type = GetType(frmExplorer).Assembly.GetType("Agora.Console.LsSystem")
    Private Const Shared_ As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private Session As LocalSession
    Private SetupFile As String
    Private UiThread As Thread
    Private Failure As Exception
    ''' <summary>Set at the end: the UI thread then closes every window but the explorer (whose closing ends the process).</summary>
    Private Closing As Boolean

    Private Shared Function Field(ByVal Name As String) As FieldInfo
        Return LsSystem.GetField(Name, Shared_)
    End Function

    Private Shared ReadOnly Property Explorer As frmExplorer
        Get
            Return CType(Field("frm").GetValue(Nothing), frmExplorer)
        End Get
    End Property

    Private Shared Function Tree() As TreeView
        Return CType(Explorer.Controls.Find("tvTree", True)(0), TreeView)
    End Function

    ''' <summary>Runs Work on the console's UI thread and waits for it.</summary>
    Private Shared Sub OnUi(ByVal Work As Action)
        Explorer.Invoke(Work)
    End Sub

    Private Shared Function Applications() As List(Of String)
        Dim Names As New List(Of String)
        OnUi(Sub()
                 For Each Node As TreeNode In Tree().Nodes(0).Nodes
                     Names.Add(Node.Text)
                 Next
             End Sub)
        Return Names
    End Function

    Private Shared Function SetupWrite(ByVal FileName As String, ByVal Details As List(Of ConsoleApplicationDetail)) As String
        Dim Target = Path.Combine(Path.GetTempPath(), FileName & "_" & Guid.NewGuid.ToString("N") & ".vcsf")
        Assert.That(New VisionConsoleSetupFileHandler().Write(Target, Details), [Is].True)
        Return Target
    End Function

    <OneTimeSetUp()>
    Public Sub ConsoleStart()
        Session = New LocalSession
        Session.InstallPrepare()
        SetupFile = SetupWrite("agora_console", New List(Of ConsoleApplicationDetail) From {New ConsoleApplicationDetail(New VisionConsoleSetupFileDetail)})
        ' What the command line's .vcsf argument sets before Main reads it.
        Field("SetupFilePath").SetValue(Nothing, SetupFile)
        Dim Shown As New ManualResetEvent(False)
        UiThread = New Thread(Sub()
                                  ' Shows the explorer's arrival; any other window that comes up unasked (the
                                  ' engine's message boxes) is recorded and closed, and at the end every window.
                                  Dim Ticker As New System.Windows.Forms.Timer With {.Interval = 100}
                                  AddHandler Ticker.Tick, Sub()
                                                              If Explorer IsNot Nothing AndAlso Explorer.Visible Then Shown.Set()
                                                              For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                                                  If TypeOf F Is frmExplorer OrElse (Not Closing AndAlso (TypeOf F Is ManageConsoleApplications OrElse F.GetType().Name = "frmAbout")) Then Continue For
                                                                  Dim Text = F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                                                  If Not Closing Then Session.Messages.Add(F.Text & ": " & If(Text Is Nothing, "", CStr(Text.GetValue(F))))
                                                                  F.Close()
                                                              Next
                                                          End Sub
                                  Ticker.Start()
                                  Try
                                      LsSystem.GetMethod("Main").Invoke(Nothing, Nothing)
                                  Catch ex As Exception
                                      Failure = ex
                                  End Try
                                  Ticker.Stop()
                                  Shown.Set()
                              End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        Assert.That(Shown.WaitOne(180000), [Is].True, "The explorer window did not come up")
        Assert.That(Failure, [Is].Null)
        Assert.That(Explorer.Visible, [Is].True, String.Join(" / ", Session.Messages))
    End Sub

    <OneTimeTearDown()>
    Public Sub ConsoleStop()
        Try
            Closing = True
            UiThread.Join(2000)
        Finally
            File.Delete(SetupFile)
            File.Delete(Path.Combine(BinDir, "Installed.vcal"))
            Session.Stop()
        End Try
    End Sub

    <Test()>
    Public Sub ExplorerShowsTheSetupFilesApplications()
        Assert.That(Applications(), [Is].EqualTo({"Test Application"}))
        OnUi(Sub() Assert.That(Tree().Nodes.Count, [Is].EqualTo(1)))
    End Sub

    ''' <summary>File New empties the tree, opening the setup file fills it again, Save writes what runs.</summary>
    <Test()>
    Public Sub FileNewOpenSave()
        Dim Saved = SetupWrite("agora_console_saved", New List(Of ConsoleApplicationDetail))
        Try
            OnUi(Sub() Assert.That(New CommandConsoleApplicationsNew().Execute(), [Is].True))
            Assert.That(Applications(), [Is].Empty)
            OnUi(Sub() Assert.That(CBool(LsSystem.GetMethod("SetupFileOpen", {GetType(String)}).Invoke(Nothing, {SetupFile})), [Is].True))
            Assert.That(Applications(), [Is].EqualTo({"Test Application"}))
            Field("SetupFilePath").SetValue(Nothing, Saved)
            OnUi(Sub() Assert.That(New CommandConsoleApplicationsSave().Execute(), [Is].True))
            Dim Back = New VisionConsoleSetupFileHandler().Read(Saved)
            Assert.That(Back.Select(Function(d) d.NameInternal), [Is].EqualTo({"TestApplication"}))
        Finally
            Field("SetupFilePath").SetValue(Nothing, SetupFile)
            File.Delete(Saved)
        End Try
    End Sub

    ''' <summary>The manager lists the applications of Installed.vcal; the one picked is what the console then runs.</summary>
    <Test()>
    Public Sub ManageConsoleApplicationsFromInstalled()
        Dim Locations = Path.Combine(BinDir, "Installed.vcal")
        Dim Handler As New VisionConsoleSetupFileHandler
        Assert.That(Handler.CreateNewConsoleApplicationLocatorFile(Locations), [Is].True)
        Assert.That(Handler.AddConsoleApplicationLocation(Locations, GetType(TestApplication).Assembly.Location), [Is].True)
        OnUi(Sub() Call New CommandConsoleApplicationsNew().Execute())
        Assert.That(Applications(), [Is].Empty)
        Dim Listed As New List(Of String)
        OnUi(Sub()
                 Dim Ticker As New System.Windows.Forms.Timer With {.Interval = 200}
                 AddHandler Ticker.Tick, Sub()
                                             For Each F In Application.OpenForms.OfType(Of ManageConsoleApplications).ToList
                                                 Ticker.Stop()
                                                 Dim Offered = CType(F.Controls.Find("lvSelection", True)(0), ListView)
                                                 For Each Item As ListViewItem In Offered.Items
                                                     Listed.Add(Item.Text)
                                                 Next
                                                 If Offered.Items.Count > 0 Then
                                                     Offered.Items(0).Selected = True
                                                     GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Offered, {EventArgs.Empty})
                                                 End If
                                                 CType(F.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                             Next
                                         End Sub
                 Ticker.Start()
                 Assert.That(New CommandConsoleApplicationsManage().Execute(), [Is].True)
                 Ticker.Dispose()
             End Sub)
        Assert.That(Listed, [Is].EqualTo({"Test Application"}))
        Assert.That(Applications(), [Is].EqualTo({"Test Application"}))
    End Sub

    Private Shared Function ApplicationNode() As ConsoleTreeItem
        Dim Item As ConsoleTreeItem = Nothing
        OnUi(Sub() Item = CType(Tree().Nodes(0).Nodes(0), TreeNodeExtender).ConsoleTreeItemGet)
        Return Item
    End Function

    ''' <summary>Help > About (the menu item) shows the About box with the console's name.</summary>
    <Test()>
    Public Sub HelpAboutShowsTheConsole()
        Dim Shown As String = Nothing
        OnUi(Sub()
                 Dim Ticker As New System.Windows.Forms.Timer With {.Interval = 200}
                 AddHandler Ticker.Tick, Sub()
                                             For Each F In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "frmAbout").ToList
                                                 Ticker.Stop()
                                                 Shown = F.Controls.Find("lblProductName", True)(0).Text
                                                 F.Close()
                                             Next
                                         End Sub
                 Ticker.Start()
                 Dim Help = Explorer.Controls.OfType(Of MenuStrip).Single().Items.OfType(Of ToolStripMenuItem).Single(Function(i) i.Name = "ConsoleManagerParentBarHelp")
                 Help.DropDownItems.OfType(Of ToolStripItem).Single(Function(i) i.Name = "ConsoleManagerMenuItemAbout").PerformClick()
                 Ticker.Dispose()
             End Sub)
        Assert.That(Shown, [Does].StartWith(CStr(Field("ProjectDisplayName").GetValue(Nothing)) & " ("))
    End Sub

    ''' <summary>The application's Log off leaves a collapsed "..." under it; Log on brings its own items back.</summary>
    <Test()>
    Public Sub ApplicationLogOffAndOn()
        Dim Item = ApplicationNode()
        Dim Application = CType(CType(Item, Object).ConsoleApplication, ConsoleApplication)
        Assert.That(Application.IsLoggedOn, [Is].True)
        OnUi(Sub() Assert.That(Item.Commands(0).Execute(), [Is].True))
        Assert.That(Application.IsLoggedOn, [Is].False)
        OnUi(Sub() Assert.That(Tree().Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text), [Is].EqualTo({"..."})))
        OnUi(Sub() Assert.That(Item.Commands(0).Execute(), [Is].True))
        Assert.That(Application.IsLoggedOn, [Is].True)
        OnUi(Sub() Assert.That(Tree().Nodes(0).Nodes(0).Nodes.Count, [Is].EqualTo(0)))
    End Sub

    ''' <summary>
    ''' Closing the explorer window exits as File > Exit does: the applications are asked first, and
    ''' while one refuses to finish the window stays open. (Where all agree the console ends its
    ''' process, which a test in this process can't watch; started on its own, the console stops at
    ''' the engine's key check.)
    ''' </summary>
    <Test()>
    Public Sub ClosingTheWindowIsRefusedWhileAnApplicationMayNotFinish()
        TestApplication.FinishAsked = 0
        TestApplication.IsFinishRefused = True
        Try
            OnUi(Sub() Explorer.Close())
            Thread.Sleep(500)
            Assert.That(TestApplication.FinishAsked, [Is].EqualTo(1))
            OnUi(Sub() Assert.That(Explorer.Visible, [Is].True))
        Finally
            TestApplication.IsFinishRefused = False
        End Try
    End Sub

    Private Shared Function Automate(ByVal ApplicationName As String) As String()
        Dim Task = Path.Combine(Path.GetTempPath(), "agora_console_task_" & Guid.NewGuid.ToString("N") & ".vcas")
        File.WriteAllLines(Task, {"<AutomationCommand>", "<Application>", "<Version>1</Version>", "<ApplicationName>" & ApplicationName & "</ApplicationName>",
                                  "</Application>", "<ApplicationDetail>", "<Version>1</Version>", "</ApplicationDetail>",
                                  "<TaskList>", "<Task>", "<TaskName>Daily</TaskName>", "</Task>", "</TaskList>", "</AutomationCommand>"})
        Dim Setup = SetupWrite("agora_console_task", New List(Of ConsoleApplicationDetail) From {New ConsoleApplicationDetail(New VisionConsoleSetupFileDetail)})
        Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(BinDir, "Agora.Console.exe") & """ """ & Setup & """ """ & Task & """") With {.UseShellExecute = False}
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Try
            Using Screen As New OwnDisplay
                Start.EnvironmentVariables("DISPLAY") = Screen.Name
                Using Run = Process.Start(Start)
                    Dim Deadline = Now.AddSeconds(180)
                    Do Until Run.WaitForExit(300)
                        If Now > Deadline Then
                            Run.Kill()
                            Assert.Fail("The console did not end its automation run: " & String.Join(" / ", Screen.Closed))
                        End If
                        Screen.CloseWindows()
                    Loop
                End Using
            End Using
            Dim Result = Path.ChangeExtension(Task, ".vcar")
            Assert.That(File.Exists(Task), [Is].False, "the task file is used up")
            Dim Lines = File.ReadAllLines(Result)
            File.Delete(Result)
            Return Lines
        Finally
            File.Delete(Setup)
            File.Delete(Task)
        End Try
    End Function

    ''' <summary>With a task the window never shows: the application runs it and its result is written.</summary>
    <Test()>
    Public Sub AutomationTaskRuns()
        Assert.That(Automate("TestApplication"), [Is].EqualTo({"1", "Success", "TaskName|Daily"}))
    End Sub

    <Test()>
    Public Sub AutomationTaskForAnApplicationNotInTheSetupFails()
        Assert.That(Automate("Missing"), [Is].EqualTo({"1", "Failed", "Can't find application Missing"}))
    End Sub

End Class
