Imports System.Reflection
Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' The Vision Console's jobs on the console of this test process (ConsoleHost: the shipped
''' setup file's Report Desk, SYTAREL and Setup behind the engine's licence gate): its explorer
''' and tree, File New, Open and Save, Manage Console Applications from Installed.vcal, Help >
''' About, an application's Log off and Log on, Setup's tree with its panels, and a file inserted
''' into Report Desk through its document handler.
''' </summary>
<TestFixture()>
Public Class ConsoleTests

    Private Shared ReadOnly BinDir As String = TestContext.CurrentContext.TestDirectory

    <OneTimeSetUp()>
    Public Sub ConsoleStart()
        ConsoleHost.Start()
    End Sub

    <SetUp()>
    Public Sub MessagesClear()
        ConsoleHost.Messages.Clear()
        ConsoleHost.Unanswered()
    End Sub

    Private Shared Function Shipped() As List(Of ConsoleApplicationDetail)
        Return New VisionConsoleSetupFileHandler().Read(ConsoleHost.SetupFile)
    End Function

    ''' <summary>The tree lists the setup file's applications under their translated names.</summary>
    <Test()>
    Public Sub ExplorerShowsTheSetupFilesApplications()
        Dim Names = ConsoleHost.Applications()
        Assert.That(Names, [Is].EqualTo(Shipped().Select(Function(d) ConsoleHost.Agora.Translate(d.ConsoleTreeDisplayName))), String.Join(" / ", ConsoleHost.Messages))
        Assert.That(Names(0), [Is].EqualTo("Report Desk"))
        Assert.That(Names.Where(Function(n) n.StartsWith("@")), [Is].Empty)
        ConsoleHost.OnUi(Sub() Assert.That(ConsoleHost.Tree().Nodes.Count, [Is].EqualTo(1)))
    End Sub

    Private Shared Function SetupWrite(ByVal Details As List(Of ConsoleApplicationDetail)) As String
        Dim Target = Path.Combine(Path.GetTempPath(), "agora_console_" & Guid.NewGuid.ToString("N") & ".vcsf")
        Assert.That(New VisionConsoleSetupFileHandler().Write(Target, Details), [Is].True)
        Return Target
    End Function

    ''' <summary>
    ''' File New finishes the applications and empties the tree; File Open of a setup file loads its
    ''' applications (Report Desk and SYTAREL: Setup's constructor starts a session of its own, which
    ''' meets the engine's key check); Save writes what runs.
    ''' </summary>
    <Test()>
    Public Sub FileNewOpenSave()
        Dim Opened = SetupWrite(Shipped().Take(2).ToList())
        Dim Saved = SetupWrite(New List(Of ConsoleApplicationDetail))
        Try
            ConsoleHost.OnUi(Sub() Assert.That(New CommandConsoleApplicationsNew().Execute(), [Is].True, String.Join(" / ", ConsoleHost.Messages)))
            Assert.That(ConsoleHost.Applications(), [Is].Empty)
            ConsoleHost.OnUi(Sub() Assert.That(CBool(ConsoleHost.Run("SetupFileOpen", Opened)), [Is].True))
            Assert.That(ConsoleHost.Applications(), [Is].EqualTo(ConsoleHost.OnUi(Function() Shipped().Take(2).Select(Function(d) ConsoleHost.Agora.Translate(d.ConsoleTreeDisplayName)).ToList())))
            ConsoleHost.Field("SetupFilePath").SetValue(Nothing, Saved)
            ConsoleHost.OnUi(Sub() Assert.That(New CommandConsoleApplicationsSave().Execute(), [Is].True))
            Assert.That(New VisionConsoleSetupFileHandler().Read(Saved).Select(Function(d) d.NameInternal), [Is].EqualTo({"ReportDesk", "SYTAREL"}))
        Finally
            File.Delete(Opened)
            File.Delete(Saved)
            ConsoleHost.Reload()
        End Try
    End Sub

    ''' <summary>File Open of a file that is no setup file shows the error; the console and its applications go on.</summary>
    <Test()>
    Public Sub OpenOfABrokenSetupFileKeepsTheApplications()
        Dim Broken = Path.Combine(Path.GetTempPath(), "agora_console_" & Guid.NewGuid.ToString("N") & ".vcsf")
        File.WriteAllText(Broken, "no setup file")
        Try
            Dim Before = ConsoleHost.Applications()
            ConsoleHost.OnUi(Sub() Assert.That(CBool(ConsoleHost.Run("SetupFileOpen", Broken)), [Is].False))
            Assert.That(ConsoleHost.Applications(), [Is].EqualTo(Before))
            Assert.That(ConsoleHost.Messages, Has.Some.Contains("Invalid File"))
        Finally
            File.Delete(Broken)
        End Try
    End Sub

    ''' <summary>
    ''' The manager lists the applications of Installed.vcal (beside the console) from their DLLs;
    ''' the one picked is what the console then runs.
    ''' </summary>
    <Test()>
    Public Sub ManageConsoleApplicationsFromInstalled()
        Dim Locations = Path.Combine(BinDir, "Installed.vcal")
        Dim Handler As New VisionConsoleSetupFileHandler
        Assert.That(Handler.CreateNewConsoleApplicationLocatorFile(Locations), [Is].True)
        For Each Detail In Shipped()
            Assert.That(Handler.AddConsoleApplicationLocation(Locations, Path.GetFullPath(Detail.AssemblyFile)), [Is].True)
        Next
        Dim Listed As New List(Of String)
        Try
            ConsoleHost.OnUi(Sub() Call New CommandConsoleApplicationsNew().Execute())
            ConsoleHost.Answer("ManageConsoleApplications", Sub(F)
                                                                Dim Offered = CType(F.Controls.Find("lvSelection", True)(0), ListView)
                                                                Listed.AddRange(Offered.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                                                Offered.Items(0).Selected = True
                                                                GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Offered, {EventArgs.Empty})
                                                                CType(F.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                                            End Sub)
            ConsoleHost.OnUi(Sub() Assert.That(New CommandConsoleApplicationsManage().Execute(), [Is].True))
            Assert.That(ConsoleHost.Unanswered(), [Is].Empty)
            Dim Names = ConsoleHost.OnUi(Function() Shipped().Select(Function(d) ConsoleHost.Agora.Translate(d.ConsoleTreeDisplayName)).ToList())
            Assert.That(Listed, [Is].EquivalentTo(Names))
            Assert.That(ConsoleHost.Applications(), [Is].EqualTo({Listed(0)}), String.Join(" / ", ConsoleHost.Messages))
        Finally
            File.Delete(Locations)
            ConsoleHost.Reload()
        End Try
    End Sub

    ''' <summary>Help > About (the menu item) shows the About box with the console's name.</summary>
    <Test()>
    Public Sub HelpAboutShowsTheConsole()
        Dim Shown As String = Nothing
        ConsoleHost.Answer("frmAbout", Sub(F)
                                           Shown = F.Controls.Find("lblProductName", True)(0).Text
                                           F.Close()
                                       End Sub)
        ConsoleHost.OnUi(Sub()
                             ConsoleHost.Tree().SelectedNode = ConsoleHost.Tree().Nodes(0)
                             Dim Help = ConsoleHost.Explorer.Controls.OfType(Of MenuStrip).Single().Items.OfType(Of ToolStripMenuItem).Single(Function(i) i.Name = "ConsoleManagerParentBarHelp")
                             Help.DropDownItems.OfType(Of ToolStripItem).Single(Function(i) i.Name = "ConsoleManagerMenuItemAbout").PerformClick()
                         End Sub)
        Assert.That(Shown, [Does].StartWith(CStr(ConsoleHost.Field("ProjectDisplayName").GetValue(Nothing)) & " ("))
    End Sub

    Private Shared Function Children(ByVal Item As ConsoleTreeItem) As List(Of String)
        Return ConsoleHost.OnUi(Function() Enumerable.Range(0, Item.ChildCount()).Select(Function(i) Item.ChildGet(i).Text).ToList())
    End Function

    ''' <summary>
    ''' Report Desk (logged on with the console's user) logs off through its Log off command, which
    ''' leaves a collapsed "..." under it; Log on brings its repository back.
    ''' </summary>
    <Test()>
    Public Sub ReportDeskLogOffAndOn()
        Dim Item = ConsoleHost.ApplicationItem("ReportDesk")
        Dim App = ConsoleHost.Application("ReportDesk")
        Assert.That(App.IsLoggedOn, [Is].True, App.Message())
        Dim Repository = Children(Item)
        Assert.That(Repository, [Is].Not.Empty)
        ConsoleHost.OnUi(Sub() Assert.That(Item.Commands(0).Execute(), [Is].True))
        Assert.That(App.IsLoggedOn, [Is].False)
        ConsoleHost.OnUi(Sub() Assert.That(ConsoleHost.Tree().Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text), [Is].EqualTo({"..."})))
        ConsoleHost.OnUi(Sub() Assert.That(Item.Commands(0).Execute(), [Is].True))
        Assert.That(App.IsLoggedOn, [Is].True, String.Join(" / ", ConsoleHost.Messages))
        Assert.That(Children(Item), [Is].EqualTo(Repository))
    End Sub

    Private Shared Function Tag(ByVal Item As ConsoleTreeItem) As String
        Return CStr(Item.GetType().GetProperty("nodeTag").GetValue(Item))
    End Function

    ''' <summary>
    ''' Setup starts logged off; its Log on asks for the administrator (the install's super user,
    ''' system without a password), then its tree holds its nodes; the SERIAL group and the ALLOCATION
    ''' product group show the blank panel, the product's serialisation and an application's
    ''' allocation their own.
    ''' </summary>
    <Test()>
    Public Sub SetupLogsOnAndShowsItsTreeAndPanels()
        Dim Item = ConsoleHost.ApplicationItem("VSetup")
        Dim App = ConsoleHost.Application("VSetup")
        Assert.That(App.IsLoggedOn, [Is].False)
        ConsoleHost.Answer("UserLogonForm", Sub(F)
                                                F.Controls.Find("txUserCode", True)(0).Text = "system"
                                                F.Controls.Find("txUserPassword", True)(0).Text = ""
                                                CType(F.Controls.Find("cmOK", True)(0), Button).PerformClick()
                                            End Sub)
        ConsoleHost.OnUi(Sub() Assert.That(Item.Commands(0).Execute(), [Is].True))
        Assert.That(ConsoleHost.Unanswered(), [Is].Empty)
        Assert.That(App.IsLoggedOn, [Is].True, String.Join(" / ", ConsoleHost.Messages))
        Dim Top = ConsoleHost.OnUi(Function() Enumerable.Range(0, Item.ChildCount()).Select(Function(i) Item.ChildGet(i)).ToList())
        Assert.That(Top.Select(AddressOf Tag), [Is].EqualTo({"SETUP/USERS", "SETUP/REMOTE", "SETUP/PROFILES", "SETUP/SECURITY", "SETUP/SERIAL", "SETUP/ALLOCATION", "SETUP/GENERAL"}))
        Dim Shown As New List(Of String)
        For Each Node In {Top(4), Top(4).ChildGet(0), Top(5).ChildGet(0), Top(5).ChildGet(0).ChildGet(0)}
            ConsoleHost.Select(Node)
            Shown.Add(ConsoleHost.Panel().GetType().Name)
        Next
        Assert.That(Shown, [Is].EqualTo({"UserControl", "ctlSerialisation", "UserControl", "ctlUserAllocation"}), String.Join(" / ", ConsoleHost.Messages))
    End Sub

    Private Shared Function MenuItem(ByVal Items As ToolStripItemCollection, ByVal CommandID As String) As ToolStripMenuItem
        For Each Item In Items.OfType(Of ToolStripMenuItem)
            If TypeOf Item.Tag Is Command AndAlso CType(Item.Tag, Command).ID = CommandID Then Return Item
            Dim Found = MenuItem(Item.DropDownItems, CommandID)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Report Desk's Insert Folder (its menu in the console, its repository selected) adds the
    ''' folder and its file through the document handler of the file's kind, which Report Desk loads
    ''' from beside its Documents.xml.
    ''' </summary>
    <Test()>
    Public Sub ReportDeskInsertsAFolderThroughItsDocumentHandler()
        Dim Folder = Path.Combine(Path.GetTempPath(), "agora_console_" & Guid.NewGuid().ToString("N"), "Minutes")
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "notes.txt"), "agenda")
        Try
            Dim Repository = ConsoleHost.OnUi(Function() ConsoleHost.ApplicationItem("ReportDesk").ChildGet(0))
            ConsoleHost.Select(Repository)
            ConsoleHost.Answer("frmImportFolder", Sub(F)
                                                      F.Controls.Find("txtFolder", True)(0).Text = Folder
                                                      CType(F.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                                  End Sub)
            ConsoleHost.OnUi(Sub()
                                 Dim Item = ConsoleHost.Explorer.Controls.OfType(Of MenuStrip).Select(Function(m) MenuItem(m.Items, "FileInsertFolder")).First(Function(i) i IsNot Nothing)
                                 Assert.That(Item.Enabled, [Is].True)
                                 Item.PerformClick()
                             End Sub)
            Assert.That(ConsoleHost.Unanswered(), [Is].Empty)
            Dim Minutes As Object = ConsoleHost.OnUi(Function() Enumerable.Range(0, Repository.ChildCount()).Select(Function(i) Repository.ChildGet(i)).Single(Function(c) c.Text = "Minutes"))
            Dim Notes As Object = ConsoleHost.OnUi(Function()
                                                       Minutes.Expand(False, New String() {})
                                                       Return Enumerable.Range(0, Minutes.ChildCount()).Select(Function(i) Minutes.ChildGet(i)).Single(Function(c) c.Text = "notes.txt")
                                                   End Function)
            Dim Documents = Assembly.LoadFrom(Path.Combine(ConsoleHost.Root, "033_AgoraReportDeskGUIConsole", "src", "bin", "Debug", "Agora.ReportDesk.Documents.dll")).GetType("Agora.ReportDesk.Documents.ReportDeskDocuments")
            Dim Handler = Function(Key As Object) Documents.GetMethod("getDocument", {Key.GetType()}).Invoke(Nothing, {Key}).GetType()
            Assert.That(Handler(CInt(Notes.Category)), [Is].EqualTo(Handler(".txt")), String.Join(" / ", ConsoleHost.Messages))
            Assert.That(Handler(".txt").Name, [Does].Contain("Text"))
        Finally
            Directory.Delete(Path.GetDirectoryName(Folder), True)
        End Try
    End Sub

End Class
