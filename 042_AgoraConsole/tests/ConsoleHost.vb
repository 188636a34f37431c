Imports System.Configuration
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Threading
Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' The Vision Console of this test process (one a process; fixtures call Start in their
''' OneTimeSetUp): started in-process on a UI thread of its own, as its Main starts it with the
''' shipped setup file 042_AgoraConsole/src/Console.vcsf (Report Desk 033, SYTAREL 019, Setup 013;
''' its paths are from the repository root, which is the working directory here, as the README
''' starts it), behind the engine's licence gate. The install and client settings store are those
''' the setup leaves (018's LocalSession); the key check stays closed: where the console's start
''' meets it the host sets the state that a passed check leaves and the program's own code runs
''' from there:
''' - the console's gateway client (Needle's Agora facade): the console's own ClientStart, then
'''   the session that SYTAREL's logon starts (IS_GENERIC_VBM) as the gateway leaves it after the
'''   engine's start, and ANNA (secret1) logged on through Needle's user facade as that logon does;
''' - Setup (013), whose constructor starts a session of its own: its own steps (its SetupMain,
'''   menu) around that session as its SetupMain.SessionStart leaves it once past the check.
''' The engine's super user (system, no password) is made as the install makes it. Report Desk's
''' repository is the database of this process's appSettings ReportDeskConnectionString (023's
''' schema, its licence row as the Report Desk parts' tests hold it, ANNA its administrator). Modal windows are handed to the answers queued with Answer;
''' any other is closed and its text kept in Messages.
''' </summary>
Public NotInheritable Class ConsoleHost

    Private Const ANY As BindingFlags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    Public Shared ReadOnly BinDir As String = TestContext.CurrentContext.TestDirectory
    ''' <summary>The repository root (the console's working directory).</summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(BinDir, "../../../.."))
    ''' <summary>The shipped setup file.</summary>
    Public Shared ReadOnly SetupFile As String = Path.Combine(Root, "042_AgoraConsole", "src", "Console.vcsf")
    Public Shared ReadOnly LsSystem As Type = GetType(frmExplorer).Assembly.GetType("Agora.Console.LsSystem")
    ''' <summary>The install and client settings store; its Client is the console's gateway client.</summary>
    Public Shared Session As LocalSession
    Private Shared UiThread As Thread
    Private Shared Failure As Exception
    Private Shared ReadOnly Answers As New List(Of KeyValuePair(Of String, Action(Of Form)))
    Private Shared ReadOnly Answering As New HashSet(Of Form)

    Private Sub New()
    End Sub

    ''' <summary>Texts of the windows that came up unasked (closed) since the last Clear.</summary>
    Public Shared ReadOnly Property Messages As List(Of String)
        Get
            Return Session.Messages
        End Get
    End Property

    Public Shared Function Field(ByVal Name As String) As FieldInfo
        Return LsSystem.GetField(Name, ANY)
    End Function

    ''' <summary>Runs a private step of the console's module LsSystem.</summary>
    Public Shared Function Run(ByVal Name As String, ParamArray Args() As Object) As Object
        Return LsSystem.GetMethods(ANY).Single(Function(m) m.Name = Name AndAlso m.GetParameters().Length = Args.Length AndAlso
                                                   (Args.Length = 0 OrElse m.GetParameters()(0).ParameterType.IsInstanceOfType(Args(0)))).Invoke(Nothing, Args)
    End Function

    Public Shared ReadOnly Property Explorer As frmExplorer
        Get
            Return CType(Field("frm").GetValue(Nothing), frmExplorer)
        End Get
    End Property

    Public Shared ReadOnly Property Agora As Global.Agora.Needle.AgoraFacade
        Get
            Return CType(Field("oAgora").GetValue(Nothing), Global.Agora.Needle.AgoraFacade)
        End Get
    End Property

    Public Shared ReadOnly Property Console As ConsoleDetail
        Get
            ' A WithEvents field: a property over its backing field.
            Return CType(LsSystem.GetProperty("oConsole", ANY).GetValue(Nothing), ConsoleDetail)
        End Get
    End Property

    Public Shared Function Tree() As TreeView
        Return CType(Explorer.Controls.Find("tvTree", True)(0), TreeView)
    End Function

    ''' <summary>Runs Work on the console's UI thread and waits for it.</summary>
    Public Shared Sub OnUi(ByVal Work As Action)
        Explorer.Invoke(Work)
    End Sub

    Public Shared Function OnUi(Of T)(ByVal Work As Func(Of T)) As T
        Return CType(Explorer.Invoke(Work), T)
    End Function

    ''' <summary>The texts of the tree's application nodes.</summary>
    Public Shared Function Applications() As List(Of String)
        Return OnUi(Function() Tree().Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList())
    End Function

    ''' <summary>The running application of the setup file's NameInternal.</summary>
    Public Shared Function Application(ByVal NameInternal As String) As ConsoleApplication
        Return OnUi(Function() Console.ConsoleApplicationGet(Console.FindConsoleApplicationIndexByInternalName(NameInternal)))
    End Function

    ''' <summary>The console's tree item of an application (the node under the root).</summary>
    Public Shared Function ApplicationItem(ByVal NameInternal As String) As ConsoleTreeItem
        Dim At = OnUi(Function() Console.FindConsoleApplicationIndexByInternalName(NameInternal))
        Return OnUi(Function() CType(Tree().Nodes(0).Nodes(At), TreeNodeExtender).ConsoleTreeItemGet)
    End Function

    ''' <summary>Selects an item's node as a click on it does (the console shows its panel and menus).</summary>
    Public Shared Sub [Select](ByVal Item As ConsoleTreeItem)
        OnUi(Sub()
                 If Item.Extender Is Nothing OrElse Item.Extender.TreeView Is Nothing Then Item.Expand(False, Nothing)
                 Tree().SelectedNode = Item.Extender
             End Sub)
    End Sub

    ''' <summary>The control shown in the console's panel (right of the tree).</summary>
    Public Shared Function Panel() As Control
        Return OnUi(Function()
                        Dim Split = CType(Explorer.Controls.Find("splcMain", True)(0), SplitContainer)
                        Return If(Split.Panel2.Controls.Count = 0, Nothing, Split.Panel2.Controls(0))
                    End Function)
    End Function

    ''' <summary>The next modal window of this type (its class name) is handed to the action, on the UI thread.</summary>
    Public Shared Sub Answer(ByVal FormType As String, ByVal Action As Action(Of Form))
        SyncLock Answers
            Answers.Add(New KeyValuePair(Of String, Action(Of Form))(FormType, Action))
        End SyncLock
    End Sub

    ''' <summary>Answers not yet taken (a test's expected windows that did not come up); cleared.</summary>
    Public Shared Function Unanswered() As List(Of String)
        SyncLock Answers
            Dim Left = Answers.Select(Function(a) a.Key).ToList()
            Answers.Clear()
            Return Left
        End SyncLock
    End Function

    Private Shared Sub AnswerShownForms()
        For Each F As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList
            If TypeOf F Is frmExplorer OrElse Not F.Visible OrElse Answering.Contains(F) Then Continue For
            If Not F.Modal AndAlso F.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim Action As Action(Of Form) = Nothing
            SyncLock Answers
                Dim At = Answers.FindIndex(Function(a) a.Key = F.GetType().Name)
                If At >= 0 Then
                    Action = Answers(At).Value
                    Answers.RemoveAt(At)
                End If
            End SyncLock
            If Action Is Nothing Then
                Dim Text = F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(F.Text & ": " & If(Text Is Nothing, F.GetType().Name, CStr(Text.GetValue(F))))
                F.Close()
            Else
                Answering.Add(F)
                Dim Taken = F
                AddHandler F.FormClosed, Sub() Answering.Remove(Taken)
                F.BeginInvoke(Action, F)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A gateway client's local session start as it stands once the engine's Start has passed its
    ''' development-key check (GateState.SessionPass), its start asserted.
    ''' </summary>
    Private Shared Sub SessionPass(ByVal Direct As Global.Agora.Gateway.csAgora, ByVal App As Global.Agora.Engine.csEngineConstants.LS_APPLICATION)
        If Direct.LocalClient Is Nothing Then Direct.LocalClient = New Global.Agora.Engine.csAgora
        Direct.LocalClient.Engine.System.SilentRunning = Direct.System.SilentRunning
        Dim Result = GateState.SessionPass(Direct, App)
        Assert.That(Result, [Is].EqualTo(Global.Agora.Engine.csEngineConstants.LS_START.IS_OK), Direct.LocalClient.Engine.System.SilentRunningErrorMessage & " / " & String.Join(" / ", Messages))
    End Sub

    ''' <summary>
    ''' Setup (013) as its constructor leaves it once its session is past the key check: the
    ''' application named, its SetupMain made, that session (LS_SETUP, as SetupMain.SessionStart
    ''' asks), its menu made and wired.
    ''' </summary>
    Private Shared Function SetupApplicationMake(ByVal Detail As ConsoleApplicationDetail) As ConsoleApplication
        Dim Type_ = Assembly.LoadFrom(Path.GetFullPath(Detail.AssemblyFile)).GetType(Detail.TypeName)
        Dim App = CType(FormatterServices.GetUninitializedObject(Type_), ConsoleApplication)
        GetType(ConsoleApplication).GetConstructor({GetType(String)}).Invoke(App, New Object() {"Agora.Console.Setup"})
        Dim SetupMain = Type_.GetField("_setup", ANY).FieldType
        Dim Setup = Activator.CreateInstance(SetupMain, New Object() {""})
        SessionPass(CType(SetupMain.GetField("oAgora", ANY).GetValue(Setup), Global.Agora.Gateway.csAgora), Global.Agora.Engine.csEngineConstants.LS_APPLICATION.LS_SETUP)
        SetupMain.GetField("url", ANY).SetValue(Setup, "")
        SetupMain.GetField("client", ANY).SetValue(Setup, "Setup")
        Type_.GetField("_setup", ANY).SetValue(App, Setup)
        Type_.GetField("_url", ANY).SetValue(App, "")
        Type_.GetField("_menu", ANY).SetValue(App, SetupMain.GetMethod("createMenu").Invoke(Setup, Nothing))
        Type_.GetMethod("setMenuEventHandlers", ANY).Invoke(App, Nothing)
        Return App
    End Function

    ''' <summary>
    ''' The console's LoadConsoleApplication for the setup file's applications, Setup (last in the
    ''' shipped file) made as SetupApplicationMake gives it and then handed on as the console does.
    ''' </summary>
    Private Shared Sub ApplicationsLoad(ByVal Details As List(Of ConsoleApplicationDetail))
        Dim Setup = Details.FindIndex(Function(d) d.NameInternal = "VSetup")
        Assert.That(Setup, [Is].EqualTo(-1).Or.EqualTo(Details.Count - 1), "Setup stands last")
        Run("LoadConsoleApplication", Details.Where(Function(d) d.NameInternal <> "VSetup").ToList())
        If Setup < 0 Then Return
        Console.ConsoleApplicationAdd(SetupApplicationMake(Details(Setup)))
        Console.ConsoleApplicationGet(Setup).Data = Details(Setup)
        Console.ConsoleApplicationGet(Setup).ConsoleApplicationPass(Console.ConsoleApplicationGet(Setup))
    End Sub

    ''' <summary>The console's Main with the shipped setup file, up to its window shown.</summary>
    Private Shared Sub Main()
        Dim Needle = Field("oNeedle").GetValue(Nothing)
        Field("IconHashTable").SetValue(Nothing, CType(Needle, Global.Agora.Needle.Main).ResourceManager.IconHashTableGet(LsSystem.Assembly))
        Agora.System.ClientStart()
        Session.Client = Agora.Direct
        ConsoleSessionPass()
        Dim Engine = Agora.Direct.LocalClient.Engine
        Engine.User.Create(Global.Agora.Engine.csEngineConstants.LE_USER_NAME_SUPERUSER, "System", "", Global.Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, False, 0, "", 0, False, False)
        Engine.User.Create("ANNA", "Anna Analyst", "secret1", Global.Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False)
        Assert.That(Agora.User.LogOn("ANNA", "secret1"), [Is].True, String.Join(" / ", Messages))

        Field("ProjectDisplayName").SetValue(Nothing, Agora.Translate("@VISION_CONSOLE"))
        Field("DefaultConsolePanel").SetValue(Nothing, New Global.Agora.Needle.ucPanelLabel(Agora.Translate("@TREE_SELCTNODE")))
        Field("_Language").SetValue(Nothing, Engine.Language.Translation)
        Field("frm").SetValue(Nothing, New frmExplorer)
        SetupFileLoad()
        Tree().Focus()
        Explorer.ShowDialog()
    End Sub

    ''' <summary>The console's session as SYTAREL's logon starts it, recorded by Needle as started.</summary>
    Private Shared Sub ConsoleSessionPass()
        SessionPass(Agora.Direct, Global.Agora.Engine.csEngineConstants.LS_APPLICATION.IS_GENERIC_VBM)
        GetType(Global.Agora.Needle.AgoraSystemFacade).GetField("_IsSessionStarted", ANY).SetValue(Agora.System, True)
    End Sub

    ''' <summary>
    ''' The shipped setup file's applications loaded and shown as InitialiseFromSetupFile does with
    ''' the command line's .vcsf argument.
    ''' </summary>
    Private Shared Sub SetupFileLoad()
        Field("SetupFilePath").SetValue(Nothing, SetupFile)
        Dim Details = CType(Run("SetupFileParse", SetupFile), List(Of ConsoleApplicationDetail))
        Field("_ConsoleApplicationDetailsInitial").SetValue(Nothing, Details)
        Field("ConsoleApplicationDetailsCurrent").SetValue(Nothing, Details)
        ApplicationsLoad(Details)
        Run("Initialise")
        Explorer.Synchronise()
        Tree().SelectedNode = Tree().Nodes(0)
    End Sub

    ''' <summary>
    ''' Back to the shipped setup file's applications after a test changed them, as File Open of
    ''' it does (SetupFileOpen), Setup made as at the start. The console's session is started again
    ''' where an application's Finish ended it.
    ''' </summary>
    Public Shared Sub Reload()
        OnUi(Sub()
                 Assert.That(CBool(Run("FinishConsoleApplications")), [Is].True, String.Join(" / ", Messages))
                 If Not Agora.Direct.System.SessionActive Then
                     ConsoleSessionPass()
                 End If
                 If Not Agora.Direct.Users.LogonDone Then Assert.That(Agora.User.LogOn("ANNA", "secret1"), [Is].True, String.Join(" / ", Messages))
                 Console.Clear()
                 SetupFileLoad()
             End Sub)
    End Sub

    ''' <summary>Report Desk's repository: 023's schema, ANNA its administrator under her Vision password.</summary>
    Private Shared Sub ReportDeskPrepare()
        Dim Connection = ConfigurationManager.AppSettings("ReportDeskConnectionString")
        Dim Database = Connection.Split(";"c).Select(Function(p) p.Split("="c)).Single(Function(p) p(0).Trim.ToUpper = "DATABASE")(1).Trim
        LocalSession.SqlRun(LocalSession.SERVER, "DROP DATABASE IF EXISTS " & Database & ";CREATE DATABASE " & Database)
        Dim Folder = Path.Combine(Root, "033_AgoraReportDeskGUIConsole", "src", "bin", "Debug")
        LocalSession.SqlRun(LocalSession.SERVER & ";Database=" & Database, File.ReadAllText(Path.Combine(Folder, "Database", "ReportDesk.sql")))
        Dim Seed = CStr(Assembly.LoadFrom(Path.Combine(Folder, "Agora.ReportDesk.Data.dll")).GetType("Agora.ReportDesk.Data.ReportDeskQueries").GetField("SEED_PWD").GetValue(Nothing))
        Dim Password = CStr(Assembly.LoadFrom(Path.Combine(Folder, "Agora.ReportDesk.Common.dll")).GetType("Agora.ReportDesk.Common.ReportDeskCommon").GetMethod("EncryptPWD").Invoke(Nothing, New Object() {"secret1", Seed}))
        Using Con As New Data.Odbc.OdbcConnection(LocalSession.SERVER & ";Database=" & Database)
            Con.Open()
            ' The repository's licence row as the Report Desk parts' tests hold it (029's ReportDeskRepository), then ANNA.
            Using Cmd = Con.CreateCommand()
                Cmd.CommandText = "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT1, DAT_TEXT2, DAT_TEXT3) VALUES ('AGSXM-9999-011-001', 'Test Licensee', ?, 'TEST-SERIAL')"
                Cmd.Parameters.AddWithValue("expiry", Date.Today.AddYears(1).ToString("yyyy-MM-dd"))
                Cmd.ExecuteNonQuery()
            End Using
            For Each Statement In {"INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT2, DAT_TEXT3, DAT_TEXT4) VALUES ('AGUSR-DEF-ANNA', ?, '', '')",
                                   "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES ('AGSECV-1-0001', 1, 'Administrators')",
                                   "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES ('AGSECV-1-0001-01', 0, 'U]ANNA~~')",
                                   "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG) VALUES ('AGSECV-1-0001-99', -1)"}
                Using Cmd = Con.CreateCommand()
                    Cmd.CommandText = Statement
                    If Statement.Contains("?") Then Cmd.Parameters.AddWithValue("pwd", Password)
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Starts the console once in this process (later calls return at once).</summary>
    Public Shared Sub Start()
        If UiThread IsNot Nothing Then
            Assert.That(Failure, [Is].Null, "The console did not start")
            Return
        End If
        Environment.CurrentDirectory = Root
        ' The folders that the plug-ins' setup details name their DLL and icon by, as their installs set them.
        Environment.SetEnvironmentVariable("LsAgSytarelDLLFolder", Path.Combine(Root, "019_AgoraSYTAREL", "src", "bin", "Debug"))
        Environment.SetEnvironmentVariable("LsAgSytarelIconFolder", Path.Combine(Root, "019_AgoraSYTAREL", "src", "bin", "Debug", "Icons"))
        Environment.SetEnvironmentVariable("LsAgSetupDLLFolder", Path.Combine(Root, "013_AgoraConsoleSetup", "src", "bin", "Debug"))
        Session = New LocalSession
        Session.InstallPrepare()
        ReportDeskPrepare()
        Dim Shown As New ManualResetEvent(False)
        UiThread = New Thread(Sub()
                                  Dim Ticker As New System.Windows.Forms.Timer With {.Interval = 150}
                                  AddHandler Ticker.Tick, Sub()
                                                              If Explorer IsNot Nothing AndAlso Explorer.Visible Then Shown.Set()
                                                              AnswerShownForms()
                                                          End Sub
                                  Ticker.Start()
                                  Try
                                      Main()
                                  Catch ex As Exception
                                      Failure = If(TypeOf ex Is TargetInvocationException, ex.InnerException, ex)
                                  End Try
                                  Shown.Set()
                              End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        Assert.That(Shown.WaitOne(300000), [Is].True, "The explorer window did not come up")
        Assert.That(Failure, [Is].Null, String.Join(" / ", Messages))
        Assert.That(Explorer.Visible, [Is].True, String.Join(" / ", Messages))
    End Sub

    ''' <summary>At the end of the run: the databases go, the registry settings are put back.</summary>
    Public Shared Sub [Stop]()
        If Session Is Nothing Then Return
        Try
            Dim Connection = ConfigurationManager.AppSettings("ReportDeskConnectionString")
            Dim Database = Connection.Split(";"c).Select(Function(p) p.Split("="c)).Single(Function(p) p(0).Trim.ToUpper = "DATABASE")(1).Trim
            LocalSession.SqlRun(LocalSession.SERVER, "DROP DATABASE IF EXISTS " & Database)
        Catch
        End Try
        Session.Stop()
        Session = Nothing
    End Sub

End Class

''' <summary>Ends this process's console host after the last fixture.</summary>
<SetUpFixture()>
Public Class ConsoleHostEnd
    <OneTimeTearDown()>
    Public Sub [End]()
        ConsoleHost.Stop()
    End Sub
End Class
