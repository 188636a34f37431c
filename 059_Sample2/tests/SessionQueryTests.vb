Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO
Imports System.Reflection
Imports Sample2

''' <summary>
''' A session with a query through the sample's gateway in local mode, on the engine's sample
''' product in a MariaDB database of its own (as 017's tests set it up). The engine's
''' development-key gate stays closed: the test begins from the state that a passed session start
''' leaves (engine started by its own SystemStart, the gateway's session id and objects in place),
''' then logs on through the gateway and runs SQL in the sample's first window.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SessionQueryTests

    ''' <summary>
    ''' Each test gets its own MariaDB database, built from Engine.sql and SampleProduct.sql, and
    ''' its own SQLite client store in a temp folder, found through two HKLM values; TearDown ends
    ''' the gateway session and removes all three. The test starts the engine past its gate through
    ''' its internal Main and SystemStart, creates the user ANNA and builds a query's SQL. It then
    ''' puts the sample's gateway in the state a passed start leaves, logs on through it and runs
    ''' the SQL in the first sample window. Dismissing wraps each step that may show a message box,
    ''' closing the box and keeping its text.
    ''' </summary>
    Private Const LS_REG_KEY As String = "Software\Vision\LsAgEg10"
    ''' <summary>
    ''' The server's connection string names no database; SetUp appends ";Database=" with the test's
    ''' own, both for its scripts and for the client store's DSN row.
    ''' </summary>
    Private Const SERVER As String = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;UID=agora;PWD=agora"
    Private DATABASE As String = ""
    Private mDir As String

    Private Shared Sub SqlRun(ByVal ConnectionString As String, ByVal Script As String)
        Using Con As New OdbcConnection(ConnectionString)
            Con.Open()
            ' A script is split at each ";" and every line whose trimmed text starts with "--" is
            ' dropped, so "  -- note" vanishes while "x INT -- note" stays; a piece left blank, as
            ' after a final ";", is skipped.
            For Each Statement In Script.Split(";"c)
                Dim Command = String.Join(vbLf, Statement.Split(CChar(vbLf)).Where(Function(l) Not l.Trim.StartsWith("--")))
                If Command.Trim = "" Then Continue For
                Using Cmd = Con.CreateCommand()
                    Cmd.CommandText = Command
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Private Shared Function Script(ByVal Name As String) As String
        ' Scripts are read from the test's output folder, so they must be copied there with the
        ' build.
        Return File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, Name))
    End Function

    <SetUp>
    Public Sub DatabasesCreate()
        ' The name is the prefix plus the first 12 hex digits of a new GUID in upper case, so each
        ' test's database name differs.
        DATABASE = "AGORA_SAMPLE2_TEST_" & Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
        SqlRun(SERVER, "CREATE DATABASE " & DATABASE)
        ' The two scripts are joined with ";" so that a script with no final semicolon does not
        ' run into the next one's first statement.
        SqlRun(SERVER & ";Database=" & DATABASE, Script("Engine.sql") & ";" & Script("SampleProduct.sql"))
        mDir = Path.Combine(Path.GetTempPath(), "agora_sample2_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(mDir)
        Dim Store = "Data Source=" & Path.Combine(mDir, "client.db")
        ' The client settings are collected and run over the SQLite connection below, not through
        ' SqlRun, which opens ODBC connections only.
        Dim Statements As New List(Of String)
        For Each Statement In Script("ClientSettings.sql").Split(";"c)
            Dim Command = String.Join(vbLf, Statement.Split(CChar(vbLf)).Where(Function(l) Not l.Trim.StartsWith("--")))
            If Command.Trim <> "" Then Statements.Add(Command)
        Next
        For Each Row In {"ProductCode=Vision", "ProductDesc=Vision", "Engine=MYSQL", "Enabled=Yes", "Visible=Yes", "Status=0",
                         "DSN=" & SERVER & ";Database=" & DATABASE, "Database=" & DATABASE}
            ' Each row is split at its first "=" only, so the DSN row keeps the whole connection
            ' string, with its own "=" signs, as its value; it becomes key "Vision:DSN" under
            ' section AL_CON.
            Dim At = Row.IndexOf("="c)
            Statements.Add("INSERT INTO ""Register"" VALUES('AL_CON', 'Vision:" & Row.Substring(0, At) & "', '" & Row.Substring(At + 1) & "')")
        Next
        ' GetFactory needs the Mono.Data.Sqlite provider registered with DbProviderFactories;
        ' otherwise it throws and SetUp fails.
        Using Con = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            Con.ConnectionString = Store
            Con.Open()
            For Each Text As String In Statements
                Using Cmd = Con.CreateCommand()
                    Cmd.CommandText = Text
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' These two values point at the store just filled; TearDown deletes them again.
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            Key.SetValue("ClientDatabaseProvider", "Mono.Data.Sqlite")
            Key.SetValue("ClientDatabaseConnectionString", Store)
        End Using
    End Sub

    <TearDown>
    Public Sub DatabasesDelete()
        ' The sample's one gateway session ends with the test.
        Dim Ended As New List(Of String)
        ' The shutdown runs inside Dismissing so that a box it shows cannot block the teardown;
        ' its result and the collected texts are not checked.
        Dismissing(Ended, Function() mdSample.oAgora.System.SessionShutdown(""))
        ' A failed drop, as with the server unreachable, is swallowed so that the registry values
        ' and the folder are still removed.
        Try
            SqlRun(SERVER, "DROP DATABASE IF EXISTS " & DATABASE)
        Catch
        End Try
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            Key.DeleteValue("ClientDatabaseProvider", False)
            Key.DeleteValue("ClientDatabaseConnectionString", False)
        End Using
        Try
            Directory.Delete(mDir, True)
        Catch
        End Try
    End Sub

    Private Shared Function Dismissing(Of T)(ByVal Messages As List(Of String), ByVal Work As Func(Of T)) As T
        ' The timer closes the boxes that Work shows while Work runs, and Work's result is
        ' returned after the Using block has disposed of the timer.
        Using Tick As New Timer With {.Interval = 100}
            AddHandler Tick.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If f.GetType().Name = "MessageBoxForm" Then
                            Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            Messages.Add(f.Text & ": " & If(Text Is Nothing, "", CStr(Text.GetValue(f))))
                            f.Close()
                        End If
                    Next
                End Sub
            Tick.Start()
            Return Work()
        End Using
    End Function

    ''' <summary>
    ''' The state the gateway's local session start leaves once the engine has passed its gate.
    ''' </summary>
    Private Shared Sub SessionAsAPassedStartLeavesIt(ByVal Gateway As Agora.Gateway.csAgora, ByVal Engine As Agora.Engine.csAgora)
        ' One id goes both to the gateway's private _SessionID and to the engine's SessionId, so
        ' the two sides hold the same session.
        Dim Id = Guid.NewGuid().ToString()
        Gateway.LocalClient = Engine
        GetType(Agora.Gateway.csSystem).GetField("_SessionID", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Gateway.System, Id)
        Engine.Engine.System.SessionId = Id
        Gateway.Fenteno.System = New Agora.Gateway.csAlriVikystem
        Gateway.Fenteno.Query = New Agora.Gateway.csFentenoQuery
        ' Initialize is non-public and takes the gateway, so each new part is tied to the gateway
        ' by reflection.
        For Each Part As Object In {Gateway.Fenteno.System, Gateway.Fenteno.Query}
            Part.GetType().GetMethod("Initialize", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Part, {Gateway})
        Next
    End Sub

    <Test>
    Public Sub ASessionLogsOnAndRunsSqlInTheFirstSample()
        Dim Messages As New List(Of String)
        Dim Engine As New Agora.Engine.csAgora()
        Engine.Engine.System.SilentRunning = True
        ' The engine's own start steps past its gate, reached by reflection (they are internal to it).
        Const All As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        ' EngineBase and its Main are internal, so they are reached with the All flags; ec is read
        ' only after Main has run, and its Application field is set before SystemStart(False).
        Dim Base As Object = Engine.Engine.GetType().GetField("EngineBase", All).GetValue(Engine.Engine)
        Dismissing(Messages, Function() Base.GetType().GetMethod("Main", All, Nothing, Type.EmptyTypes, Nothing).Invoke(Base, Nothing))
        Dim Control As Object = Base.GetType().GetField("ec", All).GetValue(Base)
        Control.GetType().GetField("Application", All).SetValue(Control, Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES)
        Dim Result = Dismissing(Messages, Function() Base.GetType().GetMethod("SystemStart", All).Invoke(Base, New Object() {False}))
        ' If the start does not answer IS_OK, the collected message texts become the failure text.
        Assert.That(Result, [Is].EqualTo(Agora.Engine.csEngineConstants.LS_START.IS_OK), String.Join(" / ", Messages))
        ' ANNA is made an admin with the credentials that the gateway logon below passes.
        Dismissing(Of Object)(Messages, Function() Engine.Engine.User.Create("ANNA", "Anna Analyst", "secret1", Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
        ' The query asks for a detail report of customer names filtered on REGION equal to SOUTH;
        ' ConvertQueryToSQL fills Sql by reference, and a result whose Item is Nothing means the
        ' conversion passed.
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_NAME")
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "SOUTH", Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Sql As String = Nothing
        Assert.That(Engine.DTO.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)

        ' This runs only after the engine's start and the user exist; mdSample.oAgora is the
        ' sample's shared gateway, the one the logon and the sample window go through.
        SessionAsAPassedStartLeavesIt(mdSample.oAgora, Engine)
        Dim Message As String = "", Developer As String = ""
        Assert.That(Dismissing(Messages, Function() mdSample.oAgora.Users.Logon("ANNA", "secret1", Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, Message, Developer)),
                    [Is].EqualTo(Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK), Message & " / " & Developer & " / " & String.Join(" / ", Messages))

        Using Sample As New wnSample1
            Sample.Show()
            Sample.TxSQL.Text = Sql
            ' Earlier texts are cleared so that only the boxes shown by the SQL run fail the check
            ' below.
            Messages.Clear()
            Dismissing(Messages, Function()
                                     ' The lambda returns 0 only because Dismissing takes a Func.
                                     Sample.cmExecuteSQL.PerformClick()
                                     Return 0
                                 End Function)
            Assert.That(Messages, [Is].Empty)
            ' The expected name comes from the SampleProduct.sql data for the SOUTH filter.
            Assert.That(Sample.lvResults.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text), [Is].EqualTo({"Birch Supplies"}))
            Sample.Close()
        End Using
    End Sub

End Class
