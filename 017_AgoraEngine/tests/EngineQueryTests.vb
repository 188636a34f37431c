Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO

''' <summary>
''' The query engine's jobs against a real database: the engine's server tables and the sample
''' product (src/Database/Engine.sql, SampleProduct.sql) in a MariaDB database of their own,
''' reached through ODBC (driver "MariaDB Unicode") by a DSN-less connection string, as the
''' client settings store's connection list gives it. The development-key check of
''' csSystem.Start stays closed: each test begins from the state that a passed check leaves
''' (Main run, the application recorded) and goes on with the engine's own SystemStart.
''' </summary>
<TestFixture(), Apartment(Threading.ApartmentState.STA)>
Public Class EngineQueryTests

    ''' <summary>
    ''' Registry key under HKEY_LOCAL_MACHINE that SetUp fills with the client settings store's
    ''' provider and connection string. The XML import test also sets a work-file folder under it,
    ''' and TearDown and that test's Finally remove what they add, so a later test does not inherit
    ''' them.
    ''' </summary>
    Private Const LS_REG_KEY As String = "Software\Vision\LsAgEg10"
    ' One database per test, so runs side by side do not meet.
    Private DATABASE As String = ""
    ''' <summary>
    ''' Server-level ODBC connection string with no Database part. It is used as it stands for
    ''' CREATE and DROP DATABASE, and with ";Database=" plus the test's database name for everything
    ''' else, including the DSN row written into the client settings store.
    ''' </summary>
    Private Const SERVER As String = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;UID=agora;PWD=agora"
    ''' <summary>
    ''' Per-test temporary folder holding the SQLite client store and, in the XML import test, the
    ''' LsAlchemy folder. TearDown deletes it with all its contents.
    ''' </summary>
    Private mDir As String
    ''' <summary>
    ''' Connection string for the SQLite client store inside mDir. SetUp writes it both to the
    ''' provider connection here and to the registry, so the engine and the fixture open the same
    ''' file.
    ''' </summary>
    Private mStore As String

    ''' <summary>
    ''' Runs a script over one ODBC connection, one statement at a time, with ExecuteNonQuery. The
    ''' first failing statement throws out of the loop; the Using blocks still close the command and
    ''' connection, and no later statement runs.
    ''' </summary>
    Private Shared Sub SqlRun(ByVal ConnectionString As String, ByVal Script As String)
        Using Con As New OdbcConnection(ConnectionString)
            Con.Open()
            For Each Statement In Script.Split(";"c)
                ' Drops every line whose trimmed text starts with "--" before the statement is
                ' sent. For example, "-- header" followed by "CREATE TABLE t (...)" is sent as the
                ' CREATE alone.
                Dim Command = String.Join(vbLf, Statement.Split(CChar(vbLf)).Where(Function(l) Not l.Trim.StartsWith("--")))
                ' A chunk with nothing left after the comment lines are dropped is skipped. Such a
                ' chunk can be text after the script's last semicolon, or a block of comments
                ' only; without this skip, an empty command would reach the driver.
                If Command.Trim = "" Then Continue For
                Using Cmd = Con.CreateCommand()
                    Cmd.CommandText = Command
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Reads a script from NUnit's test directory, so Engine.sql, SampleProduct.sql and
    ''' ClientSettings.sql must be copied next to the test assembly. A missing file throws from
    ''' File.ReadAllText and fails SetUp.
    ''' </summary>
    Private Shared Function Script(ByVal Name As String) As String
        Return File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, Name))
    End Function

    ''' <summary>
    ''' Runs before each test and builds a fresh server database, a fresh SQLite client store and
    ''' the registry values that point the engine at that store.
    ''' </summary>
    <SetUp()>
    Public Sub DatabasesCreate()
        ' Format "N" gives 32 hex digits without hyphens. Twelve of them, in upper case, follow
        ' the 18-character prefix, so every name is 30 characters long and differs from run to
        ' run.
        DATABASE = "AGORA_ENGINE_TEST_" & Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
        ' In capitals: the engine looks for its tables in the schema named as its database in capitals.
        SqlRun(SERVER, "CREATE DATABASE " & DATABASE)
        ' Both server scripts run as one script. The ";" placed between them keeps the last
        ' statement of Engine.sql from running into the first of SampleProduct.sql even when the
        ' file has no closing semicolon. The empty chunk this can leave is skipped by SqlRun.
        SqlRun(SERVER & ";Database=" & DATABASE, Script("Engine.sql") & ";" & Script("SampleProduct.sql"))

        ' A new GUID per test keeps parallel or repeated runs from sharing a client store file.
        mDir = Path.Combine(Path.GetTempPath(), "agora_engine_query_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(mDir)
        mStore = "Data Source=" & Path.Combine(mDir, "client.db")
        ' The client store's statements are gathered first and run together later on one SQLite
        ' connection: the ClientSettings.sql schema first, then the connection rows that need its
        ' Register table.
        Dim Statements As New List(Of String)
        ' The same comment-stripping cut as SqlRun. It is repeated here because SqlRun only speaks
        ' ODBC, while the client store is SQLite.
        For Each Statement In Script("ClientSettings.sql").Split(";"c)
            Dim Command = String.Join(vbLf, Statement.Split(CChar(vbLf)).Where(Function(l) Not l.Trim.StartsWith("--")))
            If Command.Trim <> "" Then Statements.Add(Command)
        Next
        ' Registers one connection, for product code "Vision", in the client store's connection
        ' list.
        For Each Product In {"Vision"}
            ' Each entry is "Name=Value". The DSN entry carries the server string plus this test's
            ' database, so the engine reaches the same database the fixture just built.
            For Each Row In {"ProductCode=" & Product, "ProductDesc=" & Product, "Engine=MYSQL", "Enabled=Yes", "Visible=Yes", "Status=0",
                             "DSN=" & SERVER & ";Database=" & DATABASE, "Database=" & DATABASE}
                ' Only the first "=" splits the entry. "Engine=MYSQL" gives At 6, key
                ' "Vision:Engine" and value "MYSQL". The DSN entry, whose value holds many "="
                ' signs, gives key "Vision:DSN" and keeps the whole connection string as its
                ' value.
                Dim At = Row.IndexOf("="c)
                Statements.Add("INSERT INTO ""Register"" VALUES('AL_CON', '" & Product & ":" & Row.Substring(0, At) & "', '" & Row.Substring(At + 1) & "')")
            Next
        Next
        ' The factory name must match the provider value written to the registry below, so the
        ' engine resolves the same provider. GetFactory throws if the provider is not registered,
        ' and SetUp then fails before any test runs.
        Using Con = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            ' SQLite creates client.db on first open, so the schema statements run against an
            ' empty file.
            Con.ConnectionString = mStore
            Con.Open()
            For Each Text As String In Statements
                Using Cmd = Con.CreateCommand()
                    Cmd.CommandText = Text
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' CreateSubKey opens the key, or creates it if absent; writing under LocalMachine needs
        ' rights to that hive. These values are written in SetUp, so they are in place before any
        ' test makes a csAgora.
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            Key.SetValue("ClientDatabaseProvider", "Mono.Data.Sqlite")
            Key.SetValue("ClientDatabaseConnectionString", mStore)
        End Using
    End Sub

    ''' <summary>
    ''' Runs after each test, including failed ones, and undoes SetUp in reverse: server database,
    ''' registry values, then the temporary folder.
    ''' </summary>
    <TearDown()>
    Public Sub DatabasesDelete()
        ' A failed drop, for example with the server unreachable, is swallowed so the registry
        ' values and folder are still removed.
        Try
            SqlRun(SERVER, "DROP DATABASE IF EXISTS " & DATABASE)
        Catch
        End Try
        ' DeleteValue with False does not throw when the value is already gone, so TearDown also
        ' works after a SetUp that stopped early.
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            Key.DeleteValue("ClientDatabaseProvider", False)
            Key.DeleteValue("ClientDatabaseConnectionString", False)
        End Using
        ' Deleting the folder can fail while a file in it is still held open; that failure is
        ' swallowed so TearDown ends normally.
        Try
            Directory.Delete(mDir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Texts of the forms that MessagesDismissed closed. It is only read to build assertion failure
    ''' messages, so its contents never decide a test.
    ''' </summary>
    Private mMessages As New List(Of String)

    ''' <summary>
    ''' Runs Work with the engine's message boxes (e.g. the install-folder notice of Main)
    ''' dismissed as they come up; their texts are kept in mMessages.
    ''' </summary>
    Private Function MessagesDismissed(Of T)(ByVal Work As Func(Of T)) As T
        ' A Windows Forms timer raises Tick on this thread, and only while a message loop runs
        ' there. It therefore fires during a modal dialog shown inside Work, which pumps messages.
        ' If Work shows nothing, the handler never runs. The fixture's STA apartment is what makes
        ' this work.
        Dim Ticker As New Windows.Forms.Timer()
        Ticker.Interval = 200
        ' On each tick, every open form is recorded and closed, not only message boxes.
        AddHandler Ticker.Tick, Sub()
                                    ' The forms are copied into a new list first, because closing
                                    ' a form removes it from OpenForms, and changing that
                                    ' collection while looping over it would throw.
                                    For Each F As Windows.Forms.Form In New List(Of Windows.Forms.Form)(Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form))
                                        ' A form type without a non-public instance field named
                                        ' msgbox_text gives Nothing here, and its entry is then
                                        ' recorded with an empty text after the title.
                                        Dim Field = F.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                        mMessages.Add(F.Text & ": " & If(Field Is Nothing, "", CStr(Field.GetValue(F))))
                                        F.Close()
                                    Next
                                End Sub
        ' The timer starts before Work, so a dialog raised at once is also caught on the next 200
        ' ms tick.
        Ticker.Start()
        ' Finally stops and disposes the timer even when Work throws, so no timer outlives the
        ' call and closes forms later.
        Try
            Return Work()
        Finally
            Ticker.Stop()
            Ticker.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' A new csAgora, silent, taken past the development-key check as a passed check leaves it,
    ''' then started by the engine's own SystemStart.
    ''' </summary>
    Private Function Started(ByRef Result As Agora.Engine.csEngineConstants.LS_START) As Agora.Engine.csAgora
        ' Order matters: SilentRunning is set before Main, Main runs before the application is
        ' recorded, and SystemStart comes last. The start result goes back through the ByRef
        ' Result, while the client itself is the return value.
        Dim Client As New Agora.Engine.csAgora()
        Dim Base = Client.Engine.EngineBase
        Client.Engine.System.SilentRunning = True
        MessagesDismissed(Function()
                              Base.Main()
                              ' Main returns nothing, so the lambda returns a dummy 0 to fit the
                              ' Func(Of T) that MessagesDismissed takes.
                              Return 0
                          End Function)
        ' Application is set by hand to IS_XL, the value the closed development-key check would
        ' otherwise leave behind.
        Base.ec.Application = Agora.Engine.csEngineConstants.LS_APPLICATION.IS_XL
        Result = MessagesDismissed(Function() Base.SystemStart(False))
        Return Client
    End Function

    <Test()>
    Public Sub TheEngineStartsAgainstTheSampleDatabase()
        Dim Result As Agora.Engine.csEngineConstants.LS_START
        Dim Client = Started(Result)
        ' On failure, the message joins the engine's silent-running error text with every
        ' dismissed dialog text, which is the only view of why start failed.
        Assert.That(Result, [Is].EqualTo(Agora.Engine.csEngineConstants.LS_START.IS_OK), Client.Engine.System.SilentRunningErrorMessage & " / " & String.Join(" / ", mMessages))
    End Sub

    ''' <summary>
    ''' Started, with one user made through the engine's own user calls.
    ''' </summary>
    Private Function StartedWithUser() As Agora.Engine.csAgora
        ' Start must succeed before a user can be made, so the assertion stops here rather than
        ' failing later in a logon.
        Dim Result As Agora.Engine.csEngineConstants.LS_START
        Dim Client = Started(Result)
        Assert.That(Result, [Is].EqualTo(Agora.Engine.csEngineConstants.LS_START.IS_OK), Client.Engine.System.SilentRunningErrorMessage & " / " & String.Join(" / ", mMessages))
        ' The user is made with the administrator profile code. Create's own result is not
        ' checked; a failed create shows up as a failed logon in the callers.
        MessagesDismissed(Function() Client.Engine.User.Create("ANNA", "Anna Analyst", "secret1", Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
        Return Client
    End Function

    <Test()>
    Public Sub AUserLogsOn()
        Dim Client = StartedWithUser()
        Dim Message As String = "", Developer As String = ""
        ' NORMAL validation mode. Message and Developer are passed ByRef, and the engine's refusal
        ' texts come back in them for the failure message.
        Dim Result = MessagesDismissed(Function() Client.DTO.User.Logon("ANNA", "secret1", Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, Message, Developer))
        Assert.That(Result, [Is].EqualTo(Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK), Message & " / " & Developer & " / " & String.Join(" / ", mMessages))
        ' After a successful logon, the engine's current user code is the code that logged on.
        Assert.That(Client.Engine.User.Code, [Is].EqualTo("ANNA"))
    End Sub

    <Test()>
    Public Sub WithoutASerialisationTheSystemRunsInDemoMode()
        ' A fresh database has no serialisation stored, so the details report demo mode and are
        ' not marked invalid. NUnit compares the two arrays element by element, in order.
        Dim Client = LoggedOn()
        Dim Serial = Client.DTO.System.SerialisationDetailsGet()
        Assert.That({Serial.ModeDemo, Serial.IsInvalid}, [Is].EqualTo({True, False}))
    End Sub

    <Test()>
    Public Sub AWrongPasswordIsRefused()
        Dim Client = StartedWithUser()
        Dim Message As String = "", Developer As String = ""
        ' Any result other than OK passes, so the exact refusal code is left open.
        Dim Result = MessagesDismissed(Function() Client.DTO.User.Logon("ANNA", "wrong", Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, Message, Developer))
        Assert.That(Result, [Is].Not.EqualTo(Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK))
    End Sub

    ''' <summary>
    ''' A profile's product options are stored at their option numbers, whatever their order.
    ''' </summary>
    <Test()>
    Public Sub AProfilesProductOptionsAreStoredAtTheirOptionNumbers()
        ' The profile is created with an empty settings item, then found again, so the product
        ' list comes from the engine rather than from the test.
        Dim Client = LoggedOn()
        Dim Message As String = ""
        Dim Profile As New Agora.Engine.csDtoUserProfileItem With {.Code = "AGTEST", .Description = "Test", .Settings = New Agora.Engine.csDtoUserProfileSettingsItem}
        Assert.That(MessagesDismissed(Function() Client.DTO.UserProfile.Create(Profile, Message)), [Is].True, Message)
        ' The sample product stands as a product of its own, not as the primary connection.
        Client.Engine.EngineBase.curcon.Item(1).UseAsPrimary = False
        ' Single throws unless exactly one product in the profile has code "Vision", so a missing
        ' or doubled product fails here.
        Profile = Client.DTO.UserProfile.Find("AGTEST")
        Dim Product = Profile.Settings.Products.Item.Single(Function(p) p.Code = "Vision")
        ' IDs 3 and 2 are given in that order on purpose. The stored text must still put each flag
        ' at its own position.
        Product.Options.Item = {New Agora.Engine.csDtoUserProfileProductOptionsItem With {.ID = 3, .State = True},
                                New Agora.Engine.csDtoUserProfileProductOptionsItem With {.ID = 2, .State = False}}
        ' Expected stored prefix "XNYX": position 2 holds N for option 2 (False) and position 3
        ' holds Y for option 3 (True). Positions 1 and 4, which no option names, hold X.
        Assert.That(MessagesDismissed(Function() Client.DTO.UserProfile.Update(Profile, Message)), [Is].True, Message)
        Using Con As New OdbcConnection(SERVER & ";Database=" & DATABASE), Cmd = Con.CreateCommand()
            Con.Open()
            ' The row key comes from the engine's own UserProfileTableAccessUserOptions for
            ' connection 1, product "Vision" and profile "AGTEST", so the test reads the exact row
            ' the update wrote. Only the first four characters are compared.
            Cmd.CommandText = "SELECT DAT_TEXT1 FROM lasAG_SYSTEM WHERE KEY_ID = '" & Client.Engine.EngineBase.UserProfileTableAccessUserOptions(1, "Vision", "AGTEST") & "'"
            Assert.That(Left(CStr(Cmd.ExecuteScalar()), 4), [Is].EqualTo("XNYX"))
            ' A disabled product loads no options: found and updated again, the profile keeps its stored flags.
            Client.Engine.EngineBase.curcon.Item(1).Enabled = False
            ' The profile is found again with the product disabled and saved unchanged. The same
            ' command then runs a second time, at the next ExecuteScalar, to show the stored flags
            ' kept their value.
            Profile = Client.DTO.UserProfile.Find("AGTEST")
            Assert.That(MessagesDismissed(Function() Client.DTO.UserProfile.Update(Profile, Message)), [Is].True, Message)
            Assert.That(Left(CStr(Cmd.ExecuteScalar()), 4), [Is].EqualTo("XNYX"))
        End Using
    End Sub

    <Test()>
    Public Sub AUserFoundWithoutMappingDetailsIsUpdated()
        ' Two users exist: ANNA from StartedWithUser and the super user made here. The update is
        ' done while logged on as the super user.
        Dim Client = StartedWithUser()
        MessagesDismissed(Function() Client.Engine.User.Create("system", "System", "secret0", Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
        Dim Message As String = "", Developer As String = ""
        ' ADMIN_OR_NORMAL mode is needed for the super user's logon to pass.
        Assert.That(MessagesDismissed(Function() Client.DTO.User.Logon("system", "secret0", Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_OR_NORMAL, 0, Message, Developer)), [Is].EqualTo(Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim User = Client.DTO.UserAdmin.Find("ANNA")
        User.Description = "Anna Admin"
        ' Add returns the new integrated security entry, whose code is set in place. This gives
        ' ANNA one mapping where before she had none.
        User.IntegratedSecurity.Add().Code = "OFFICE\anna"
        ' Update must keep both the new description and the added mapping. The second Find reads
        ' them back from the engine, not from the object in memory.
        Assert.That(MessagesDismissed(Function() Client.DTO.UserAdmin.Update(User, Message)), [Is].True, Message)
        User = Client.DTO.UserAdmin.Find("ANNA")
        Assert.That(User.Description, [Is].EqualTo("Anna Admin"))
        ' If Item is Nothing, the null-conditional gives Nothing and the assertion fails with a
        ' mismatch rather than a NullReferenceException.
        Assert.That(User.IntegratedSecurity.Item?.Select(Function(i) i.Code), [Is].EqualTo({"OFFICE\anna"}))
    End Sub

    <Test()>
    Public Sub TheSuperUserLogsOnWhereAdminsAreAllowed()
        Dim Client = StartedWithUser()
        MessagesDismissed(Function() Client.Engine.User.Create("system", "System", "secret0", Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
        Dim Message As String = "", Developer As String = ""
        ' The same logon in ADMIN_OR_NORMAL mode as the update test, checked here on its own.
        Dim Result = MessagesDismissed(Function() Client.DTO.User.Logon("system", "secret0", Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_OR_NORMAL, 0, Message, Developer))
        Assert.That(Result, [Is].EqualTo(Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK), Message & " / " & Developer)
    End Sub

    ''' <summary>
    ''' A user code "DataLink=...|Token=..." logs on with any password (as guest, or the super user where
    ''' there is no guest) and hands its token to the product it names: that product alone is reached, not
    ''' the primary one, and the super user's own logon before and after keeps its products.
    ''' </summary>
    <Test()>
    Public Sub ATokenLogonReachesOnlyTheDataLinkItNames()
        ' Four logons in turn: super user, token for product "Other", super user, token for
        ' "Vision". One query on SA_CUSTOMER runs after each, and a logoff follows each.
        Dim Client = StartedWithUser()
        MessagesDismissed(Function() Client.Engine.User.Create("system", "System", "secret0", Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
        Dim Message As String = "", Developer As String = ""
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("CUST_CODE")
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        ' The super user logs on again between the token logons, so the test shows that a token
        ' logon leaves nothing behind that cuts the super user's products.
        For Each Logon In {"system", "DataLink=Other|Token=T1", "system", "DataLink=Vision|Token=T2"}
            ' The loop value is copied into a local for the lambda passed to MessagesDismissed.
            Dim UserCode = Logon
            ' Only the super user gets its real password; token logons get an arbitrary one.
            Dim Result = MessagesDismissed(Function() Client.DTO.User.Logon(UserCode, If(UserCode = "system", "secret0", "any"), Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_OR_NORMAL, 0, Message, Developer))
            Assert.That(Result, [Is].EqualTo(Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK), Logon & ": " & Message)
            ' Rows is reset each pass, so rows left from an earlier logon cannot satisfy the Null
            ' check for the "Other" token.
            Rows = Nothing
            Dim Answer = Client.DTO.Query.Execute(Query, Rows)
            If Logon.StartsWith("DataLink=Other") Then
                Assert.That(Rows, [Is].Null, Logon)
                ' The "Other" product has no connection in the client store. The query is refused
                ' with ERROR_PRODUCT_CODE and returns no rows.
                Assert.That(Answer.Item(0).Category, [Is].EqualTo(Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE), Logon)
            Else
                ' Three is the sample table's customer count: C001, C002 and C003. A Nothing
                ' recordset counts as 0, so the failure shows the feedback text instead of
                ' throwing.
                Assert.That(If(Rows Is Nothing, 0, Rows.Item.Length), [Is].EqualTo(3), Logon & ": " & Feedback(Answer))
            End If
            ' Every pass logs off as "system", the token logons included, so each next logon
            ' starts from a logged-off engine.
            Assert.That(Client.DTO.User.Logoff("system", Message, Developer), [Is].True, Logon & ": " & Message)
        Next
    End Sub

    ''' <summary>
    ''' Started, one user made, and that user logged on in NORMAL mode. Most tests below start from
    ''' this state.
    ''' </summary>
    Private Function LoggedOn() As Agora.Engine.csAgora
        Dim Client = StartedWithUser()
        Dim Message As String = "", Developer As String = ""
        Dim Result = MessagesDismissed(Function() Client.DTO.User.Logon("ANNA", "secret1", Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, Message, Developer))
        Assert.That(Result, [Is].EqualTo(Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK), Message)
        Return Client
    End Function

    ''' <summary>
    ''' Flattens query feedback into one text for failure messages. A list with Item Nothing means
    ''' no feedback and gives an empty text. One item gives "CATEGORY: user text developer text".
    ''' </summary>
    Private Shared Function Feedback(ByVal List As Agora.Engine.csDtoQueryFeedBackList) As String
        If List.Item Is Nothing Then Return ""
        Return String.Join(" / ", List.Item.Select(Function(i) i.Category.ToString & ": " & i.UserMessage & " " & i.DeveloperMessage))
    End Function

    <Test()>
    Public Sub AQueryOnTheSampleProductReturnsItsRows()
        ' A detail report on SA_CUSTOMER with three output fields. Only CUST_CODE is added with a
        ' sort, ascending.
        Dim Client = LoggedOn()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("CUST_CODE", Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 1, Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING)
        Query.OutputList.Add("CUST_NAME")
        Query.OutputList.Add("BALANCE")
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        Dim Result = Client.DTO.Query.Execute(Query, Rows)
        ' Item Nothing is the success signal: the engine gave no feedback items.
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        ' Values are read by output position, 0 for CUST_CODE and 1 for CUST_NAME. The ascending
        ' sort is what fixes the order C001, C002, C003.
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0)) & "|" & CStr(r.Value(1))).ToArray(),
                    [Is].EqualTo({"C001|Alder Trading", "C002|Birch Supplies", "C003|Cedar Works"}))
        ' Column 2 is BALANCE, the third output. Its column is flagged numeric by the engine.
        Assert.That(Rows.Columns.Item(2).IsNumeric, [Is].True)
    End Sub

    <Test()>
    Public Sub FiltersAndSumsGoIntoTheQuery()
        ' A summary report grouped on REGION, with BALANCE summed, filtered to NORTH. It gives one
        ' row, whose value 1 is the sum 1250.5.
        Dim Client = LoggedOn()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("REGION")
        Query.OutputList.Add("BALANCE", Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM)
        Query.FilterList.Add("REGION", "NORTH", Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        Dim Result = Client.DTO.Query.Execute(Query, Rows)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Rows.Item.Length, [Is].EqualTo(1))
        Assert.That(CDec(Rows.Item(0).Value(1)), [Is].EqualTo(1250.5D))
        ' A value converted to its raw form leaves the query's filters as they were.
        Assert.That(Client.Alchemy.Filter.ConvToRaw("SA_CUSTOMER.REGION", "SOUTH"), [Is].EqualTo("SOUTH"))
        Assert.That(Client.Alchemy.Filter.Count, [Is].EqualTo(1))
    End Sub

    <Test()>
    Public Sub ABadQueryReturnsTheEnginesFeedback()
        ' Two failures, each checked by the category of the first feedback item.
        Dim Client = LoggedOn()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("NO_SUCH_FIELD")
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        Dim Result = Client.DTO.Query.Execute(Query, Rows)
        ' An unknown output field gives no rows and ERROR_OUTPUT_CODEPATH.
        Assert.That(Rows, [Is].Null)
        Assert.That(Result.Item(0).Category, [Is].EqualTo(Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_CODEPATH))

        ' An unknown table code gives ERROR_TABLE_CODE instead. Rows is reused here and not
        ' checked again.
        Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "NO_SUCH_TABLE")
        Query.OutputList.Add("CUST_CODE")
        Result = Client.DTO.Query.Execute(Query, Rows)
        Assert.That(Result.Item(0).Category, [Is].EqualTo(Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE))
    End Sub

    <Test()>
    Public Sub TheQuerysSqlConvertsBackThroughTheEngine()
        ' A round trip: a query is turned into SQL text and back, and the output fields, extract
        ' types, filter actions and values must match what was put in.
        Dim Client = LoggedOn()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_CODE")
        Query.OutputList.Add("Vision.SA_CUSTOMER.BALANCE", Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX)
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "N%", Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION.IS_LIKE)
        Query.FilterList.Add("Vision.SA_CUSTOMER.BALANCE", "100", Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION.IS_GREATER_THAN)
        Dim Sql As String = Nothing
        ' The Item of the returned feedback list must be Nothing, meaning no feedback; the SQL
        ' text comes back through the ByRef Sql.
        Assert.That(Client.DTO.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)
        Dim Back As Agora.Engine.csDtoQueryItem = Nothing
        Dim Result = Client.DTO.Query.ConvertSQLToQuery(Sql, Back)
        Assert.That(Result.Item, [Is].Null, Feedback(Result) & " / " & Sql)
        Assert.That({Back.ProductCode, Back.TableCode}, [Is].EqualTo({"Vision", "SA_CUSTOMER"}))
        ' Extract types and filter actions are compared by member name, so "IS_MAX" must come back
        ' for the BALANCE output and "IS_LIKE" and "IS_GREATER_THAN" for the filters, with values
        ' "N%" and "100" unchanged.
        Assert.That(Back.OutputList.Item.Select(Function(o) o.CodePath & "|" & SqlQueryConversionTests.EnumName(o.ExtractType)), [Is].EqualTo({"Vision.SA_CUSTOMER.CUST_CODE|IS_NONE", "Vision.SA_CUSTOMER.BALANCE|IS_MAX"}))
        Assert.That(Back.FilterList.Item.Select(Function(f) f.CodePath & "|" & SqlQueryConversionTests.EnumName(f.Action) & "|" & f.Value(0)), [Is].EqualTo({"Vision.SA_CUSTOMER.REGION|IS_LIKE|N%", "Vision.SA_CUSTOMER.BALANCE|IS_GREATER_THAN|100"}))

        ' An unknown field still converts to SQL without feedback; only the conversion back
        ' refuses it, with ERROR_SQL.
        Query.OutputList.Add("Vision.SA_CUSTOMER.NO_SUCH_FIELD")
        Assert.That(Client.DTO.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)
        Result = Client.DTO.Query.ConvertSQLToQuery(Sql, Back)
        Assert.That(Result.Item(0).Category, [Is].EqualTo(Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL))

        ' A batch that goes on past a statement that does not parse gives it an empty query, not the one before it.
        Dim List As New Agora.Engine.csDtoQuerySqlList()
        ' The first statement parses. The second has no output list and must give exactly one
        ' ERROR_SQL item while the batch carries on.
        List.Add("SELECT [Vision.SA_CUSTOMER.CUST_CODE] FROM [Vision.SA_CUSTOMER]")
        List.Add("SELECT FROM [Vision.SA_CUSTOMER]")
        Dim Queries As Agora.Engine.csDtoQueryList = Nothing
        Result = Client.DTO.Query.ConvertSQLToQueryBatch(List, Queries)
        Assert.That(Result.Item.Select(Function(f) f.Category), [Is].EqualTo({Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL}))
        Assert.That(Queries.Item.Select(Function(q) q.TableCode), [Is].EqualTo({"SA_CUSTOMER", ""}))
    End Sub

    <Test()>
    Public Sub LookupGroupingGivesEachStatementItsOwnGroupID()
        ' Four statements: one with an unknown field, two with the same REGION filter and
        ' different outputs, and one with no WHERE.
        Dim Client = LoggedOn()
        Dim List As New Agora.Engine.csDtoQuerySqlList()
        ' The first statement names no field of the table, so the engine rejects it.
        List.Add("SELECT [Vision.SA_CUSTOMER.NO_SUCH_FIELD] FROM [Vision.SA_CUSTOMER] WHERE [Vision.SA_CUSTOMER.REGION] = 'NORTH'")
        List.Add("SELECT [Vision.SA_CUSTOMER.CUST_CODE] FROM [Vision.SA_CUSTOMER] WHERE [Vision.SA_CUSTOMER.REGION] = 'NORTH'")
        List.Add("SELECT [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER] WHERE [Vision.SA_CUSTOMER.REGION] = 'NORTH'")
        ' A statement without a WHERE has no filters, so it groups on mode, product and table alone.
        List.Add("SELECT [Vision.SA_CUSTOMER.CUST_CODE] FROM [Vision.SA_CUSTOMER]")
        ' The rejected first statement gets group 1 to itself, and the other three share group 2,
        ' giving {1, 2, 2, 2} and two groups. The rejection does not set ErrorsDetected.
        Dim Grouping = Client.DTO.Query.LookupSQLGrouping(List, "@PARAM|", "|::|")
        Assert.That(Grouping.Item.Select(Function(g) g.GroupID), [Is].EqualTo({1, 2, 2, 2}))
        Assert.That(Grouping.NumberOfGroups, [Is].EqualTo(2))
        Assert.That(Grouping.ErrorsDetected, [Is].False)
    End Sub

    <Test()>
    Public Sub TheQuerysRowLimitComesBackFromTheEngine()
        Dim Client = LoggedOn()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_CODE")
        ' Top mode IS_ROWS with Top 2 must come back from the SQL text unchanged.
        Query.FilterList.TopMode = Agora.Engine.csDtoQuery.LS_QUERY_TOP.IS_ROWS
        Query.FilterList.Top = 2
        Dim Sql As String = Nothing
        Assert.That(Client.DTO.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)
        Dim Back As Agora.Engine.csDtoQueryItem = Nothing
        Dim Result = Client.DTO.Query.ConvertSQLToQuery(Sql, Back)
        Assert.That(Result.Item, [Is].Null, Feedback(Result) & " / " & Sql)
        ' CObj boxes the enum so the array is Object, matching the mixed enum and integer expected
        ' array element by element.
        Assert.That({CObj(Back.FilterList.TopMode), Back.FilterList.Top}, [Is].EqualTo({CObj(Agora.Engine.csDtoQuery.LS_QUERY_TOP.IS_ROWS), 2}), Sql)
    End Sub

    <Test()>
    Public Sub APagedQueryHandsOnItsFurtherPagesByHandle()
        Dim Client = LoggedOn()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        ' A descending sort with page size 2 over three customers gives two pages: C003 and C002,
        ' then C001 alone.
        Query.OutputList.Add("CUST_CODE", Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 1, Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_DESCENDING)
        Query.FilterList.PageSize = 2
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        Dim Result = Client.DTO.Query.Execute(Query, Rows)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0))).ToArray(), [Is].EqualTo({"C003", "C002"}))
        Dim Page2 As Agora.Engine.csDtoRecordSet = Nothing
        Dim Ready As Boolean
        ' The handle from the first page's Page asks for page 2; Ready is filled ByRef.
        Result = Client.DTO.Query.PageGet(Rows.Page.Handle, 2, Page2, Ready)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Page2.Item.Select(Function(r) CStr(r.Value(0))).ToArray(), [Is].EqualTo({"C001"}))
        ' Page 2 is flagged as the last page. Asking again with the same handle then gives
        ' ERROR_PAGE, which is how the release of the handle is seen.
        Assert.That(Page2.Page.LastPage, [Is].True)
        ' The last page released the handle.
        Assert.That(Client.DTO.Query.PageGet(Rows.Page.Handle, 2, Page2, Ready).Item(0).Category, [Is].EqualTo(Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE))
    End Sub

    <Test()>
    Public Sub ServerStoreValuesLiveInTheServerRegister()
        Dim Client = LoggedOn()
        ' ValueGet returns the given default, "none", while no value is stored.
        Assert.That(Client.DTO.Store.Server.ValueGet("AGTEST", "Colour", "none"), [Is].EqualTo("none"))
        Assert.That(Client.DTO.Store.Server.ValueSet("AGTEST", "Colour", "green"), [Is].True)
        Assert.That(Client.DTO.Store.Server.ValueGet("AGTEST", "Colour", "none"), [Is].EqualTo("green"))
        Using Con As New OdbcConnection(SERVER & ";Database=" & DATABASE), Cmd = Con.CreateCommand()
            Con.Open()
            ' The value is stored in lasAG_SYSTEM under the key "AGTEST:Colour", section and name
            ' joined by a colon. It is compared after Trim, so trailing spaces in the stored text
            ' do not count.
            Cmd.CommandText = "SELECT DAT_TEXT1 FROM lasAG_SYSTEM WHERE KEY_ID = 'AGTEST:Colour'"
            Assert.That(CStr(Cmd.ExecuteScalar()).Trim, [Is].EqualTo("green"))
        End Using
        Assert.That(Client.DTO.Store.Server.Delete("AGTEST", "Colour"), [Is].True)
        ' After Delete, RecordGet returns Nothing rather than an empty record.
        Assert.That(Client.DTO.Store.Server.RecordGet("AGTEST", "Colour"), [Is].Null)
    End Sub

    <Test()>
    Public Sub ADictionaryTextTakesTenParameters()
        Dim Client = LoggedOn()
        ' The description uses %%1 and %%10. With ten parameters a to j, the text must come out as
        ' "From a to j"; it must not read "From a to a0", which is what replacing %%1 inside %%10
        ' would give.
        Assert.That(Client.DTO.Dictionary.Update(New Agora.Engine.csDtoDictionaryItem With {.Code = "AGTEST_TEN", .Description = {"From %%1 to %%10"}}), [Is].True)
        Assert.That(Client.DTO.Dictionary.FindDescription("<<AGTEST_TEN|a|b|c|d|e|f|g|h|i|j>>"), [Is].EqualTo("From a to j"))
    End Sub

    <Test()>
    Public Sub ASecurityViewIsCreatedFoundAndDeleted()
        Dim Client = LoggedOn()
        ' A view named "North region" with one detail, user ANNA, in the user category.
        Dim View As New Agora.Engine.csDtoSecurityViewItem With {.Code = "North region"}
        View.Details.Item = {New Agora.Engine.csDtoSecurityViewDetailsItem With {.Code = "ANNA", .Category = Agora.Engine.LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER}}
        Dim Message As String = ""
        Assert.That(MessagesDismissed(Function() Client.DTO.SecurityView.Create(View, Message)), [Is].True, Message & " / " & String.Join(" / ", mMessages))
        Dim Found = Client.DTO.SecurityView.Find("North region")
        ' The found view's bit position must equal the one on the item passed to Create.
        Assert.That(Found.BitPosition, [Is].EqualTo(View.BitPosition))
        Assert.That(Found.Details.Item.Select(Function(d) d.Code), Has.Member("ANNA"))
        Assert.That(Client.DTO.SecurityView.Delete("North region"), [Is].True)
        ' After Delete, Find returns Nothing.
        Assert.That(Client.DTO.SecurityView.Find("North region"), [Is].Null)
    End Sub

    <Test()>
    Public Sub AFileAttributeValueIsStoredAndReplaced()
        Dim Client = LoggedOn()
        Using Con As New OdbcConnection(SERVER & ";Database=" & DATABASE), Cmd = Con.CreateCommand()
            Con.Open()
            ' The attribute definition is inserted straight into lasAG_HTREEATTR: category 7,
            ' attribute 40, code "Owner". The value calls below have a definition to refer to.
            Cmd.CommandText = "INSERT INTO lasAG_HTREEATTR (Category, AttrID, Code, AttributeType, Description) VALUES (7, 40, 'Owner', 2, 'Owner')"
            Cmd.ExecuteNonQuery()
        End Using
        Dim Attribute = Client.Engine.FileAttribute
        ' InsertValue and UpdateValue each report one row affected. The calls use category 7, 11
        ' and attribute 40, and the update replaces ANNA with BEN.
        Assert.That(Attribute.InsertValue(7, 11, 40, "ANNA"), [Is].EqualTo(1))
        Assert.That(Attribute.UpdateValue(7, 11, 40, "BEN"), [Is].EqualTo(1))
        Dim Values = Attribute.FindValue(7, 11, 40)
        Assert.That(Values.Count, [Is].EqualTo(1))
        ' The value collection is read at index 1, so it is one-based.
        Assert.That(CStr(Values.Item(1).Value), [Is].EqualTo("BEN"))
        Dim Found = Attribute.Find(7, 0, "Owner")
        ' Find by code returns the one definition, attribute 40, with a child count of 1 for the
        ' single stored value.
        Assert.That({Found.Count, Found.Item(1).AttrID, Found.Item(1).ChildCount}, [Is].EqualTo({1, 40, 1}))
        ' Deleting the node's value leaves the attribute's definition.
        Attribute.DeleteValue(11, 40)
        ' After DeleteValue, no value is found, but the definition is still found once.
        Assert.That({Attribute.FindValue(7, 11, 40).Count, Attribute.Find(7, 0, "Owner").Count}, [Is].EqualTo({0, 1}))
    End Sub

    <Test()>
    Public Sub TreeHierarchyNodesAreAddedFoundAndDeleted()
        Dim Client = LoggedOn()
        Dim Tree = Client.DTO.TreeHierarchy
        ' Tree.Add fills NodeID on the items passed in. The children below read
        ' Root.Item(0).NodeID as their ParentID, so the root must be added first.
        Dim Root As New Agora.Engine.csDtoTreeHierarchyList With {.Item = {New Agora.Engine.csDtoTreeHierarchyItem With {.Category = 3, .Code = "ROOT", .Title = "Reports"}}}
        Assert.That(Tree.Add(Root), [Is].True)
        Dim Children As New Agora.Engine.csDtoTreeHierarchyList With {.Item = {
            New Agora.Engine.csDtoTreeHierarchyItem With {.Category = 3, .ParentID = Root.Item(0).NodeID, .Code = "A", .Title = "Sales"},
            New Agora.Engine.csDtoTreeHierarchyItem With {.Category = 3, .ParentID = Root.Item(0).NodeID, .Code = "B", .Title = "Stock"}}}
        Assert.That(Tree.Add(Children), [Is].True)
        ' Children come back in the order they were added: Sales, then Stock.
        Assert.That(Tree.FindChildren(3, Root.Item(0).NodeID).Item.Select(Function(n) n.Title), [Is].EqualTo({"Sales", "Stock"}))
        Children.Item(1).Title = "Stores"
        Assert.That(Tree.Update(Children), [Is].True)
        Dim Node = Tree.Find(3, Children.Item(1).NodeID)
        ' ModifiedBy is the logged-on user, ANNA, and InvalidCRC is False after the update. CStr
        ' makes the Boolean comparable in a string array.
        Assert.That({Node.Title, Node.ModifiedBy, CStr(Node.InvalidCRC)}, [Is].EqualTo({"Stores", "ANNA", "False"}))
        ' Only the children are deleted. FindChildren then gives an empty Item, which Is.Empty
        ' checks, and the root stays until the database is dropped.
        Assert.That(Tree.Delete(Children), [Is].True)
        Assert.That(Tree.FindChildren(3, Root.Item(0).NodeID).Item, [Is].Empty)
    End Sub

    <Test()>
    Public Sub TheProductAndItsTablesAreListed()
        Dim Client = LoggedOn()
        Assert.That(Client.DTO.Product.ListGet().Item.Select(Function(p) p.Code), Has.Member("Vision"))
        Assert.That(Client.DTO.Table.ListGet("Vision").Item.Select(Function(t) t.SqlTableName), Has.Member("SA_CUSTOMER"))
        ' An unknown product gives Nothing, not an empty list.
        Assert.That(Client.DTO.Table.ListGet("NOPE"), [Is].Null)
    End Sub

    <Test()>
    Public Sub FieldDetailsAndTheFieldTreeFollowTheTablesDefinition()
        Dim Client = LoggedOn()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Dim Field As Agora.Engine.csDtoFieldItem = Nothing
        ' The code path here leaves out the product, "SA_CUSTOMER.BALANCE", and is still resolved
        ' against the query's product and table.
        Assert.That(Client.DTO.Query.FieldDetailsGet(Query, "SA_CUSTOMER.BALANCE", Field).Item, [Is].Null)
        ' A filterable numeric field: a range filter with comparisons and several values, looked up as a number.
        Assert.That({Field.Description, Field.DescriptionWithPath, Field.Table.Code}, [Is].EqualTo({"BALANCE", "SA_CUSTOMER/BALANCE", "SA_CUSTOMER"}))
        ' CInt turns the enum and the attribute values into integers so they compare within one
        ' array. BALANCE is currency with two decimal places and depth 0.
        Assert.That({CInt(Field.DataType), CInt(Field.Attributes.DecimalPlaces), CInt(Field.Attributes.Depth)}, [Is].EqualTo({CInt(Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY), 2, 0}))
        Assert.That({Field.Rules.FilterMode, Field.Attributes.LookupCategory}, [Is].EqualTo({Agora.Engine.csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_RANGE, Agora.Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER}))
        Assert.That({Field.Rules.AllowOutput, Field.Rules.AllowComparisonOperators, Field.Rules.AllowMultipleFilters, Field.Rules.AllowALL}, [Is].EqualTo({True, True, True, True}))
        ' An unknown field is refused with ERROR_INVALID_CODE_PATH, a different category from the
        ' ERROR_OUTPUT_CODEPATH that Execute gives.
        Assert.That(Client.DTO.Query.FieldDetailsGet(Query, "SA_CUSTOMER.NO_SUCH_FIELD", Field).Item(0).Category, [Is].EqualTo(Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INVALID_CODE_PATH))

        Dim Tree As Agora.Engine.csDtoTreeList = Nothing
        Assert.That(Client.DTO.Tree.ListGet(Query, Tree).Item, [Is].Null)
        ' The tree lists the table's four fields in table order, each with a path of table and
        ' field.
        Assert.That(Tree.Item.Select(Function(i) i.CodePath), [Is].EqualTo({"SA_CUSTOMER.CUST_CODE", "SA_CUSTOMER.CUST_NAME", "SA_CUSTOMER.REGION", "SA_CUSTOMER.BALANCE"}))
        ' Below a field there is nothing (no joins), and an unknown table is refused.
        Assert.That(Client.DTO.Tree.ListBranchGet(Query, "SA_CUSTOMER.REGION", Tree, True).Item, [Is].Null)
        ' A branch request below a field succeeds without feedback yet returns Nothing as the item
        ' list.
        Assert.That(Tree.Item, [Is].Null)
        Query.TableCode = "NO_SUCH_TABLE"
        ' The query object is reused with its table code changed, so the same ListGet now returns
        ' ERROR_TABLE_CODE.
        Assert.That(Client.DTO.Tree.ListGet(Query, Tree).Item(0).Category, [Is].EqualTo(Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE))
    End Sub

    <Test()>
    Public Sub TheCategoryListPlacesEachTableOnceAndEndsACycle()
        Dim Client = LoggedOn()
        ' Five category rows: SALES at the root, RECEIVABLES under SALES, SA_CUSTOMER under
        ' RECEIVABLES and again under SALES, and a second SALES row under RECEIVABLES that closes
        ' a cycle.
        SqlRun(SERVER & ";Database=" & DATABASE,
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('SALES', 'S', NULL, 'Group', 1, 'Sales');" &
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('RECEIVABLES', 'AR', 'SALES', 'Group', 1, 'Receivables');" &
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('SA_CUSTOMER', 'CU', 'RECEIVABLES', 'Table', 1, 'Customers');" &
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('SA_CUSTOMER', 'CU', 'SALES', 'Table', 2, 'Customers again');" &
            "INSERT INTO lasAG_CatTables (TableCode, TableCodeUser, ParentTableCode, NodeType, DisplayOrder, Description) VALUES ('SALES', 'S', 'RECEIVABLES', 'Group', 2, 'Back to the root')")
        ' The category list is read after the rows exist, so it must be built from them.
        Dim List = MessagesDismissed(Function() Client.DTO.Category.ListGet("Vision"))
        Dim Shown As New List(Of String)
        ' The lambda is declared as Nothing first so its body can call Walk recursively.
        Dim Walk As Action(Of Agora.Engine.csDtoCategoryTableItem, String) = Nothing
        ' Each level adds one "-" to the indent. "-RECEIVABLES" is a child of SALES, and "--X"
        ' would be a grandchild.
        Walk = Sub(Item, Indent)
                   Shown.Add(Indent & Item.Code)
                   If Item.Item IsNot Nothing Then
                       For Each Child In Item.Item
                           Walk(Child, Indent & "-")
                       Next
                   End If
               End Sub
        For Each Item In List.Item
            Walk(Item, "")
        Next
        ' Expected: SA_CUSTOMER appears once, directly under SALES, RECEIVABLES ends up with no
        ' child, and SALES does not come back under RECEIVABLES.
        Assert.That(Shown, [Is].EqualTo({"SALES", "-RECEIVABLES", "-SA_CUSTOMER"}), String.Join(" / ", mMessages))
    End Sub

    ''' <summary>
    ''' The catalogue is imported from the engine's Settings\LsAlchemy\Category.xml when the
    ''' category list is asked for: a header group, a table below it and the table's fields come
    ''' back as the file gives them.
    ''' </summary>
    <Test()>
    Public Sub TheCategoryListImportsCategoryXml()
        ' The XML is written to LsAlchemy\Category.xml inside mDir, and JetWorkFileDir below
        ' points the engine at mDir.
        Directory.CreateDirectory(Path.Combine(mDir, "LsAlchemy"))
        File.WriteAllText(Path.Combine(mDir, "LsAlchemy", "Category.xml"),
            "<Category><Tables>" &
            "<Table Code=""SALES"" ParentCode="""" NodeType=""Group"" CodeUser=""S"" Description=""Sales""/>" &
            "<Table Code=""SA_CUSTOMER"" ParentCode=""SALES"" NodeType=""Table"" CodeUser=""CU"" Description=""Customers"" IsFact=""Yes"">" &
            "<Fields><Field Code=""CUST_CODE"" DataType=""String"" Length=""10"" Description=""Code""/>" &
            "<Field Code=""BALANCE"" DataType=""Currency"" Description=""Balance"" IsOptional=""Yes""/></Fields></Table>" &
            "</Tables></Category>")
        ' The work-file folder is set before LoggedOn creates the client, with a trailing
        ' separator on the path.
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            Key.SetValue("JetWorkFileDir", mDir & Path.DirectorySeparatorChar)
        End Using
        Dim List As Agora.Engine.csDtoCategoryList
        ' Finally removes the registry value even when logon or ListGet throws, so later tests do
        ' not read this folder.
        Try
            Dim Client = LoggedOn()
            List = MessagesDismissed(Function() Client.DTO.Category.ListGet("Vision"))
        Finally
            Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
                Key.DeleteValue("JetWorkFileDir", False)
            End Using
        End Try
        ' The one root group comes back as a header with code SALES and its description. Types are
        ' compared by member name.
        Assert.That(List.Item.Select(Function(g) g.Code & "|" & g.Description & "|" & SqlQueryConversionTests.EnumName(g.Type)), [Is].EqualTo({"SALES|Sales|IS_HEADER"}), String.Join(" / ", mMessages))
        Dim Table = List.Item(0).Item.Single()
        Assert.That({Table.Code, Table.CodeUser, Table.Description, SqlQueryConversionTests.EnumName(Table.Type), CStr(Table.IsFact)}, [Is].EqualTo({"SA_CUSTOMER", "CU", "Customers", "IS_TABLE", "True"}))
        ' CUST_CODE gives length 10 and optional False. BALANCE has no Length attribute and gives
        ' 0, and its IsOptional="Yes" gives True.
        Assert.That(Table.Fields.Item.Select(Function(f) f.CodePath & "|" & SqlQueryConversionTests.EnumName(f.DataType) & "|" & f.Length & "|" & f.OptionalValue),
                    [Is].EqualTo({"SA_CUSTOMER.CUST_CODE|IS_STRING|10|False", "SA_CUSTOMER.BALANCE|IS_CURRENCY|0|True"}))
    End Sub

    ''' <summary>
    ''' A product's seed SQL saved for a table updates that product's row alone, a second save with
    ''' the same text adds no row, and a table the product has no row for gets one.
    ''' </summary>
    <Test()>
    Public Sub SavingSeedSqlUpdatesTheProductsOwnRowOnceAndAddsAMissingOne()
        ' Two rows exist beforehand: one for product Vision and one for Other, both for
        ' SA_CUSTOMER.
        Dim Client = LoggedOn()
        SqlRun(SERVER & ";Database=" & DATABASE,
            "INSERT INTO lasAG_CatSQL (UniqueCode, ProductCode, TableCode, Customized, SeedSQL) VALUES ('VISION/SA_CUSTOMER', 'Vision', 'SA_CUSTOMER', 0, '<SeedSQL>SELECT 1</SeedSQL>');" &
            "INSERT INTO lasAG_CatSQL (UniqueCode, ProductCode, TableCode, Customized, SeedSQL) VALUES ('OTHER/SA_CUSTOMER', 'Other', 'SA_CUSTOMER', 0, '<SeedSQL>SELECT 2</SeedSQL>')")
        ' SA_CUSTOMER is saved twice, then SA_REGION once, all with product code "VISION" in upper
        ' case and the same seed text.
        For Each TableCode In {"SA_CUSTOMER", "SA_CUSTOMER", "SA_REGION"}
            Dim Item As New Agora.Engine.csDtoCategoryFentenoItem With {.ProductCode = "VISION", .TableCode = TableCode, .UniqueCode = "VISION/" & TableCode, .SeedSQL = "SELECT 3", .Customised = True, .ModifiedDate = Now}
            Assert.That(MessagesDismissed(Function() Client.DTO.Category.UpdateSQL(Item)), [Is].True, String.Join(" / ", mMessages))
        Next
        Dim Rows As New List(Of String)
        Using Con As New OdbcConnection(SERVER & ";Database=" & DATABASE), Cmd = Con.CreateCommand()
            Con.Open()
            Cmd.CommandText = "SELECT ProductCode, TableCode, Customized, SeedSQL FROM lasAG_CatSQL ORDER BY ProductCode, TableCode"
            Using Reader = Cmd.ExecuteReader()
                Do While Reader.Read()
                    ' The product code is upper-cased while reading, so the stored Vision row
                    ' compares as VISION whatever case it was kept in.
                    Rows.Add(Reader.GetString(0).ToUpper & " " & Reader.GetString(1) & " " & Reader.GetInt32(2) & " " & Reader.GetString(3))
                Loop
            End Using
        End Using
        ' Three rows in all: the Other row untouched, the Vision SA_CUSTOMER row updated once to
        ' customised 1 with the seed SQL wrapped in SeedSQL and an empty CombSQL, and SA_REGION
        ' added in the same form.
        Assert.That(Rows, [Is].EqualTo({"OTHER SA_CUSTOMER 0 <SeedSQL>SELECT 2</SeedSQL>",
                                        "VISION SA_CUSTOMER 1 <SeedSQL>SELECT 3</SeedSQL><CombSQL></CombSQL>",
                                        "VISION SA_REGION 1 <SeedSQL>SELECT 3</SeedSQL><CombSQL></CombSQL>"}))
    End Sub

    <Test()>
    Public Sub TheEnginesSqlTextExecutesAndReturnsRows()
        ' The SQL text comes from ConvertQueryToSQL and is run as text by ExecuteSQL. Only the
        ' SOUTH customer, Birch Supplies, matches.
        Dim Client = LoggedOn()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_NAME")
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "SOUTH", Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Sql As String = Nothing
        Assert.That(Client.DTO.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        Dim Result = Client.DTO.Query.ExecuteSQL(Sql, Rows)
        Assert.That(Result.Item, [Is].Null, Feedback(Result) & " / " & Sql)
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0))).ToArray(), [Is].EqualTo({"Birch Supplies"}))
    End Sub

    <Test()>
    Public Sub WithoutALogonAQueryIsRefused()
        ' The client is started with a user, but no one logs on. The query is refused with
        ' ERROR_USER_NOT_LOGGED_ON and no rows.
        Dim Client = StartedWithUser()
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("CUST_CODE")
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        Dim Result = Client.DTO.Query.Execute(Query, Rows)
        Assert.That(Rows, [Is].Null)
        Assert.That(Result.Item(0).Category, [Is].EqualTo(Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_USER_NOT_LOGGED_ON))
    End Sub

    <Test()>
    Public Sub StartWithThePlaceholderKeyIsRefused()
        ' Start is called directly here, with no Main run, and must return IS_OTHER_ERROR.
        Dim Client As New Agora.Engine.csAgora()
        Client.Engine.System.SilentRunning = True
        Dim Result = MessagesDismissed(Function() Client.Engine.System.Start("ENGINE_START_PASSWORD", Agora.Engine.csEngineConstants.LS_APPLICATION.IS_XL, False))
        Assert.That(Result, [Is].EqualTo(Agora.Engine.csEngineConstants.LS_START.IS_OTHER_ERROR))
        ' ec.Start stays 0 after the refusal.
        Assert.That(Client.Engine.EngineBase.ec.Start, [Is].EqualTo(0))
    End Sub

End Class
