Imports System.Data.Common
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Jobs of the engine through csAgora as the programs create it. The "Client Setup" dialog (FrmSetup)
''' is opened as they open it: a new csAgora and its
''' Engine.System.ClientSetupWindow. The client settings store is a SQLite file made from the
''' engine's schema (src/Database/ClientSettings.sql) with one product connection, and the
''' engine is pointed at it by the two registry settings it reads. The engine's own message boxes
''' on the way (missing data links, the Mono notice of the settings connection) are dismissed.
''' </summary>
<TestFixture(), Apartment(Threading.ApartmentState.STA)>
Public Class EngineJobsTests

    ''' <summary>
    ''' The engine reads its client settings location from this HKLM key. StoreCreate writes two
    ''' values here and StoreDelete removes them, but the key itself is left in place.
    ''' </summary>
    Private Const LS_REG_KEY As String = "Software\Vision\LsAgEg10"
    ''' <summary>
    ''' Each test gets its own folder, made unique by a GUID, so no two tests share a store.
    ''' StoreDelete removes the folder recursively, and the cache test builds its Cache folder
    ''' inside it.
    ''' </summary>
    Private mDir As String
    Private mStore As String

    <SetUp()>
    Public Sub StoreCreate()
        mDir = Path.Combine(Path.GetTempPath(), "agora_engine_test_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(mDir)
        ' The same connection string serves the test's own Open and is written to the registry, so
        ' the engine and the assertions read one file.
        mStore = "Data Source=" & Path.Combine(mDir, "client.db")
        Dim Statements As New List(Of String)
        ' The schema script is read from the test output folder and cut at each ';' into pieces
        ' that are run as separate commands.
        For Each Statement In File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "ClientSettings.sql")).Split(";"c)
            ' Lines whose trimmed text starts with "--" are dropped. For example, "-- settings"
            ' followed by a CREATE TABLE line keeps only the CREATE line, and a piece made only of
            ' comment lines becomes blank.
            Dim Command = String.Join(vbLf, Statement.Split(CChar(vbLf)).Where(Function(l) Not l.Trim.StartsWith("--")))
            ' Blank pieces are skipped, so ExecuteNonQuery never gets an empty command. One
            ' example is the text after the script's last ';'.
            If Command.Trim <> "" Then Statements.Add(Command)
        Next
        ' Each "Name=Value" pair becomes a Register row in group AL_CON whose key is the product
        ' code, a colon and Name. "Engine=1" gives value '1', and "DSN=" gives '', which is the
        ' empty DSN the Cancel test later expects to find unchanged.
        For Each Row In {"ProductCode=Vision", "ProductDesc=Vision", "Engine=1", "Enabled=Yes", "Visible=Yes", "Status=0", "DSN=", "Database="}
            Statements.Add("INSERT INTO ""Register"" VALUES('AL_CON', 'Vision:" & Row.Split("="c)(0) & "', '" & Row.Split("="c)(1) & "')")
        Next
        ' The %%1 placeholder takes the first parameter of a translation, so the language test
        ' expects "Hello World" in English and "Hallo Welt" in German.
        Statements.Add("INSERT INTO ""Language"" (""Code"", ""Category"", ""English"", ""German"") VALUES('AGORA_TEST_GREETING', '', 'Hello %%1', 'Hallo %%1')")
        ' All statements run on one connection in list order, so each table exists before the rows
        ' that are inserted into it.
        Using Con = Open()
            For Each Text As String In Statements
                Using Cmd = Con.CreateCommand()
                    Cmd.CommandText = Text
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' CreateSubKey opens the key or creates it if it is missing. The provider name and the
        ' connection string point the engine at the file this fixture just built.
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            Key.SetValue("ClientDatabaseProvider", "Mono.Data.Sqlite")
            Key.SetValue("ClientDatabaseConnectionString", mStore)
        End Using
    End Sub

    <TearDown()>
    Public Sub StoreDelete()
        ' DeleteValue is called with False, so a missing value does not throw. Some tests call
        ' StoreDelete themselves, and teardown then calls it a second time.
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            Key.DeleteValue("ClientDatabaseProvider", False)
            Key.DeleteValue("ClientDatabaseConnectionString", False)
        End Using
        ' Errors from deleting the folder are swallowed. For example, after a test's own
        ' StoreDelete the folder is already gone and a second Directory.Delete would throw.
        Try
            Directory.Delete(mDir, True)
        Catch
        End Try
    End Sub

    Private Function Open() As DbConnection
        ' The connection comes from the provider factory registered as "Mono.Data.Sqlite" and is
        ' opened on mStore. The caller owns it and disposes it.
        Dim Con = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
        Con.ConnectionString = mStore
        Con.Open()
        Return Con
    End Function

    Private Function StoreValue(ByVal Group As String, ByVal KeyID As String) As String
        Using Con = Open(), Cmd = Con.CreateCommand()
            ' Group and KeyID are pasted into the SQL text. Callers pass only fixed test literals.
            Cmd.CommandText = "SELECT ""DText"" FROM ""Register"" WHERE ""Group""='" & Group & "' AND ""KeyID""='" & KeyID & "'"
            Return CStr(Cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Runs ClientSetupWindow; once the setup form is up with no engine message open, Drive gets
    ''' it (once). Returns the window's result; Messages collects the texts of the boxes shown.
    ''' </summary>
    Private Function ClientSetupRun(ByVal Drive As Action(Of Form), ByVal Messages As List(Of String), Optional ByVal SetupExpected As Boolean = True) As Boolean
        Dim Agora As New Agora.Engine.csAgora()
        ' A Forms timer ticks only while this thread pumps messages, so its handler runs inside
        ' the message loop of ClientSetupWindow while that call blocks.
        Dim Ticker As New Timer()
        Dim Driven As Boolean = False
        ' Quiet counts consecutive ticks on which the setup form is visible and no other form was
        ' found. Two such ticks in a row, about 600 ms, are needed before Drive runs.
        Dim Quiet As Integer = 0
        ' Ticks counts every tick. After 100 ticks, about 30 s at 300 ms each, the setup form is
        ' closed so a stuck test ends.
        Dim Ticks As Integer = 0
        Ticker.Interval = 300
        AddHandler Ticker.Tick, Sub()
                                    Ticks += 1
                                    Dim Setup As Form = Nothing
                                    Dim Others As Integer = 0
                                    ' The open forms are copied to a list first, because closing a
                                    ' form while enumerating OpenForms would change the
                                    ' collection.
                                    For Each F As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                        If F.GetType().Name = "FrmSetup" Then
                                            Setup = F
                                        Else
                                            ' Every form other than FrmSetup is treated as an
                                            ' engine message: its caption and text are recorded,
                                            ' then it is closed.
                                            Messages.Add(F.Text & ": " & MessageText(F))
                                            F.Close()
                                            Others += 1
                                        End If
                                    Next
                                    ' Example: on tick 1 a message box is closed, so Quiet is 0;
                                    ' on tick 2 the setup form is alone, so Quiet is 1; on tick 3
                                    ' Quiet is 2 and Drive runs.
                                    Quiet = If(Others = 0 And Setup IsNot Nothing AndAlso Setup.Visible, Quiet + 1, 0)
                                    If Quiet >= 2 And Not Driven Then
                                        ' Driven is set before Drive is called. Drive's clicks let
                                        ' further ticks run, and those ticks must not call Drive
                                        ' again.
                                        Driven = True
                                        Drive(Setup)
                                    End If
                                    ' A window the test could not drive is closed, so a failing test ends.
                                    If Ticks > 100 And Setup IsNot Nothing Then Setup.Close()
                                End Sub
        Ticker.Start()
        Try
            ' The window's result is returned; the tests read True as cancelled.
            Return Agora.Engine.System.ClientSetupWindow()
        Finally
            ' Stopping and disposing the timer in Finally keeps it from closing forms after this
            ' run has ended.
            Ticker.Stop()
            Ticker.Dispose()
            ' When the dialog should appear and Drive never ran, the run fails with the collected
            ' message texts, so the cause of the failure is visible.
            If SetupExpected Then Assert.That(Driven, [Is].True, "the Client Setup form never came up: " & String.Join(" / ", Messages))
        End Try
    End Function

    Private Shared Function MessageText(ByVal F As Form) As String
        ' The message box form keeps its text in a private field named "msgbox_text". Any form
        ' without that field yields "".
        Dim Field = F.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If Field Is Nothing Then Return ""
        Return CStr(Field.GetValue(F))
    End Function

    Private Shared Sub MenuDismiss(ByVal Menu As Menu)
        ' The menu's private "tracker" field is read and its Deactivate method is invoked. If
        ' either member is missing, the call throws and the test fails.
        Dim Tracker = GetType(Menu).GetField("tracker", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Menu)
        Tracker.GetType().GetMethod("Deactivate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(Tracker, Nothing)
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal F As Form, ByVal Name As String) As T
        ' The search covers all nested controls and takes the first match. No match throws an
        ' index error, and a control of the wrong type throws a cast error.
        Return CType(F.Controls.Find(Name, True)(0), T)
    End Function

    <Test()>
    Public Sub TypingADsnShowsItOnTheConnectionAndCancelKeepsTheStore()
        Dim Messages As New List(Of String)
        Dim RowDsn As String = Nothing
        Dim Cancelled = ClientSetupRun(Sub(Setup)
                                           Dim Dsn = Find(Of ComboBox)(Setup, "CbDSN")
                                           Dsn.Focus()
                                           Dsn.Text = "AGORA_TEST_DSN"
                                           ' Row 0 is the single connection that StoreCreate
                                           ' inserted, and column 1 already shows the typed DSN
                                           ' before anything is saved.
                                           RowDsn = Find(Of ListView)(Setup, "LvConnections").Items(0).SubItems(1).Text
                                           Find(Of Button)(Setup, "CmCancel").PerformClick()
                                       End Sub, Messages)
        Assert.That(RowDsn, [Is].EqualTo("AGORA_TEST_DSN"))
        Assert.That(Cancelled, [Is].True)
        ' After Cancel the store still holds the empty DSN written by StoreCreate.
        Assert.That(StoreValue("AL_CON", "Vision:DSN"), [Is].EqualTo(""))
    End Sub

    <Test()>
    Public Sub SaveWritesTheTypedDsnToTheStore()
        Dim Messages As New List(Of String)
        Dim Cancelled = ClientSetupRun(Sub(Setup)
                                           Find(Of ComboBox)(Setup, "CbDSN").Text = "AGORA_SAVED_DSN"
                                           Find(Of Button)(Setup, "CmOK").PerformClick()
                                       End Sub, Messages)
        ' False from the window means OK was pressed, not Cancel.
        Assert.That(Cancelled, [Is].False)
        Assert.That(StoreValue("AL_CON", "Vision:DSN"), [Is].EqualTo("AGORA_SAVED_DSN"))
    End Sub

    <Test()>
    Public Sub AddOpensTheConnectionsMenu()
        Dim Messages As New List(Of String)
        Dim MenuShown As Boolean = False
        Dim Cancelled = ClientSetupRun(Sub(Setup)
                                           Dim Add = Find(Of Button)(Setup, "CmAdd")
                                           ' The menu runs its own loop until it is dismissed; once it is up, it is
                                           ' dismissed the way Mono's menu tracker does it when the user clicks away.
                                           AddHandler Add.ContextMenu.Popup, Sub(Menu, e)
                                                                                 MenuShown = True
                                                                                 ' BeginInvoke queues the dismissal so that it runs
                                                                                 ' after Popup returns, inside the menu's own loop.
                                                                                 Setup.BeginInvoke(New Action(Sub() MenuDismiss(CType(Menu, Menu))))
                                                                             End Sub
                                           ' The designer keeps the button hidden; it is shown to be pressed.
                                           Add.Visible = True
                                           ' PerformClick returns only after the menu is
                                           ' dismissed, so Cancel is pressed on a form with no
                                           ' menu open.
                                           Add.PerformClick()
                                           Find(Of Button)(Setup, "CmCancel").PerformClick()
                                       End Sub, Messages)
        Assert.That(MenuShown, [Is].True)
        Assert.That(Cancelled, [Is].True)
    End Sub

    ''' <summary>
    ''' Runs Work with the engine's message boxes dismissed as they come up.
    ''' </summary>
    Private Function MessagesDismissed(Of T)(ByVal Work As Func(Of T)) As T
        ' Unlike ClientSetupRun, this helper expects no dialog, so every form that is open on a
        ' tick is closed without being recorded.
        Dim Ticker As New Timer()
        Ticker.Interval = 300
        AddHandler Ticker.Tick, Sub()
                                    For Each F As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                        F.Close()
                                    Next
                                End Sub
        Ticker.Start()
        Try
            ' Ticks fire only while Work pumps messages, as happens while a message box is shown.
            Return Work()
        Finally
            Ticker.Stop()
            Ticker.Dispose()
        End Try
    End Function

    <Test()>
    Public Sub LanguageKeysTranslateFromTheStoreInTheAskedLanguage()
        Dim Client As New Agora.Engine.csAgora()
        ' The key is passed with its "@" prefix and one parameter, World, which fills %%1; the
        ' other four parameters are Nothing.
        Dim English = MessagesDismissed(Function() Client.DTO.Language.TransMes("@AGORA_TEST_GREETING", "World", Nothing, Nothing, Nothing, Nothing))
        Dim List As New Agora.Engine.csDtoTranslateList
        List.LangaugeId = Agora.Engine.csEngineConstants.LS_LANGUAGE.GERMAN
        List.Item = {New Agora.Engine.csDtoTranslationItem With {.Code = "@AGORA_TEST_GREETING", .Parms = {New Agora.Engine.csDtoTranslationParms With {.Value = "Welt"}}}}
        ' TransKeysGet writes Description into the list's items in place; its return value is not
        ' used.
        MessagesDismissed(Function() Client.DTO.Language.TransKeysGet(List))
        Assert.That(English, [Is].EqualTo("Hello World"))
        Assert.That(List.Item(0).Description, [Is].EqualTo("Hallo Welt"))
        ' Asking for German in one list leaves the engine's own translation language at English.
        Assert.That(Client.Engine.Language.Translation, [Is].EqualTo(Agora.Engine.csEngineConstants.LS_LANGUAGE.ENGLISH))
    End Sub

    ''' <summary>
    ''' A script control that fails to take its language, as an unregistered one does, is
    ''' reported as not created, also when the engine runs silently or its message is turned off.
    ''' </summary>
    <Test()>
    Public Sub AScriptControlThatFailsToStartIsReportedWhenSilent()
        Dim Client As New Agora.Engine.csAgora()
        ' The first try runs silently. The second try runs with messages on but with the
        ' VbScriptSupErr setting stored as "Yes". Both tries must still return True.
        Client.Engine.System.SilentRunning = True
        Dim Script As Object = Nothing
        Assert.That(MessagesDismissed(Function() Client.Engine.EngineBase.CreateObjectVbScript(Script, False)), [Is].True)
        Client.Engine.System.SilentRunning = False
        Client.Engine.EngineBase.ClientSetData("LS_ALC", "VbScriptSupErr", "Yes")
        Assert.That(MessagesDismissed(Function() Client.Engine.EngineBase.CreateObjectVbScript(Script, False)), [Is].True)
    End Sub

    ''' <summary>
    ''' The nested class carries the script control's ProgID, and its Language setter throws, which
    ''' is the start-up failure the test above expects to be reported.
    ''' </summary>
    <Runtime.InteropServices.ProgId("MSScriptControl.ScriptControl")>
    Public Class ScriptControlUnregistered
        Public WriteOnly Property Language As String
            Set(ByVal Value As String)
                Throw New InvalidOperationException("The script control is not registered.")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Without the client settings database, the engine falls back to its local settings cache
    ''' (Agora.Cache.DataProvider): the three cache files in the Cache folder beside the settings,
    ''' one table each.
    ''' </summary>
    <Test()>
    Public Sub WithoutTheSettingsDatabaseTheLocalCacheServes()
        Dim Cache = Path.Combine(mDir, "Cache")
        Dim Schema As New Dictionary(Of String, String)
        ' Each table's CREATE statement is copied from sqlite_master before StoreDelete removes
        ' the store along with mDir.
        For Each Table In {"Language", "Register", "Config"}
            Using Source = Open(), Cmd = Source.CreateCommand()
                Cmd.CommandText = "SELECT sql FROM sqlite_master WHERE name = '" & Table & "'"
                Schema(Table) = CStr(Cmd.ExecuteScalar())
            End Using
        Next
        StoreDelete()
        ' CreateDirectory also rebuilds the deleted mDir, because it creates any missing parent
        ' folders.
        Directory.CreateDirectory(Cache)
        For Each Table In Schema.Keys
            Using Con = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
                ' Each table gets its own file, named after the table with the ".cache" extension,
                ' and holding only that table.
                Con.ConnectionString = "Data Source=" & Path.Combine(Cache, Table & ".cache")
                Con.Open()
                Using Cmd = Con.CreateCommand()
                    Cmd.CommandText = Schema(Table)
                    Cmd.ExecuteNonQuery()
                End Using
            End Using
        Next
        Dim Text As String
        Using Con = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            Con.ConnectionString = "Data Source=" & Path.Combine(Cache, "Language.cache")
            Con.Open()
            Using Cmd = Con.CreateCommand()
                ' Only the English text is set; with the parameter World the expected result is
                ' "Cached World".
                Cmd.CommandText = "INSERT INTO ""Language"" (""Code"", ""Category"", ""English"") VALUES('AGORA_TEST_GREETING', '', 'Cached %%1')"
                Cmd.ExecuteNonQuery()
            End Using
        End Using
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            ' JetWorkFileDir is mDir with a trailing separator, the folder that holds Cache.
            Key.SetValue("JetWorkFileDir", mDir & Path.DirectorySeparatorChar)
        End Using
        Try
            Dim Client As New Agora.Engine.csAgora()
            Text = MessagesDismissed(Function() Client.DTO.Language.TransMes("@AGORA_TEST_GREETING", "World", Nothing, Nothing, Nothing, Nothing))
        Finally
            ' The value is removed even if the translation throws. Teardown's second StoreDelete
            ' then finds the folder gone and swallows that error.
            Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
                Key.DeleteValue("JetWorkFileDir", False)
            End Using
        End Try
        Assert.That(Text, [Is].EqualTo("Cached World"))
    End Sub

    <Test()>
    Public Sub WithoutAClientSettingsStoreTheWindowClosesItselfAsCancelled()
        Dim Messages As New List(Of String)
        Dim Driven As Boolean = False
        StoreDelete()
        ' Passing False skips the Finally assertion; Drive only records whether it was ever
        ' called.
        Dim Cancelled = ClientSetupRun(Sub(Setup) Driven = True, Messages, False)
        Assert.That(Driven, [Is].False)
        Assert.That(Cancelled, [Is].True)
        ' The expected text comes from the message box that ClientSetupRun closed and recorded.
        Assert.That(String.Join(" / ", Messages), Does.Contain("client settings database was not located"))
    End Sub

End Class
