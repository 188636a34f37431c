Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO

''' <summary>
''' The session that Needle's tests, and those of the parts built on Needle, begin from: the
''' engine started against its server tables and sample product (017's src/Database scripts) in a
''' MariaDB database of its own, reached through ODBC (driver "MariaDB Unicode"). The engine's
''' development-key check stays closed: the fixture begins from the state a passed check leaves
''' (the engine's Main run, the application recorded, its SystemStart) and the gateway's Fenteno
''' objects built as its session start builds them after that check.
''' </summary>
Public MustInherit Class NeedleSession

    ''' <summary>The start of the test database's and the install folder's names.</summary>
    Protected MustOverride ReadOnly Property DatabasePrefix As String

    Protected Const LS_REG_KEY As String = "Software\Vision\LsAgEg10"
    Protected Const SERVER As String = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;UID=agora;PWD=agora"
    Protected DATABASE As String
    Protected mDir As String
    Protected Needle As Agora.Needle.Main

    Protected Shared Sub SqlRun(ByVal ConnectionString As String, ByVal Script As String)
        Using Con As New OdbcConnection(ConnectionString)
            Con.Open()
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

    Protected Shared Function Script(ByVal Name As String) As String
        Return File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, Name))
    End Function

    ''' <summary>
    ''' Runs Work while a timer hands each newly opened form to Handle (on the UI thread), then
    ''' closes any form still open so that Work always returns.
    ''' </summary>
    Protected Shared Function WhileShown(Of T)(ByVal Handle As Action(Of Form), ByVal Work As Func(Of T)) As T
        Dim Seen As New HashSet(Of Form)
        For Each F As Form In Application.OpenForms
            Seen.Add(F)
        Next
        Dim Ticker As New Timer With {.Interval = 200}
        AddHandler Ticker.Tick, Sub()
                                    For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If Seen.Add(F) Then
                                            Try
                                                Handle(F)
                                            Finally
                                                If Not F.IsDisposed AndAlso F.Visible Then F.Close()
                                            End Try
                                        End If
                                    Next
                                End Sub
        Ticker.Start()
        Try
            Return Work()
        Finally
            Ticker.Stop()
            Ticker.Dispose()
        End Try
    End Function

    Protected Shared Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Dim Type = Target.GetType()
        Do
            Dim Field = Type.GetField(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            If Field IsNot Nothing Then Return Field.GetValue(Target)
            Type = Type.BaseType
        Loop
    End Function

    Protected Shared Sub Initialise(ByVal Target As Object, ByVal Direct As Agora.Gateway.csAgora)
        Target.GetType().GetMethod("Initialize", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Target, New Object() {Direct})
    End Sub

    <OneTimeSetUp()>
    Public Sub EngineStart()
        DATABASE = DatabasePrefix & Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
        SqlRun(SERVER, "CREATE DATABASE " & DATABASE)
        SqlRun(SERVER & ";Database=" & DATABASE, Script("Engine.sql") & ";" & Script("SampleProduct.sql"))

        mDir = Path.Combine(Path.GetTempPath(), DatabasePrefix.ToLower & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(mDir)
        Dim Store = "Data Source=" & Path.Combine(mDir, "client.db")
        Dim Statements As New List(Of String)
        For Each Statement In Script("ClientSettings.sql").Split(";"c)
            Dim Command = String.Join(vbLf, Statement.Split(CChar(vbLf)).Where(Function(l) Not l.Trim.StartsWith("--")))
            If Command.Trim <> "" Then Statements.Add(Command)
        Next
        ' The sample product's flags (ProFlags) as its product definition gives them: it offers SYTAREL.
        For Each Row In {"ProductCode=Vision", "ProductDesc=Vision", "Engine=MYSQL", "Enabled=Yes", "Visible=Yes", "Status=0", "ProFlags={SYTAREL}",
                         "DSN=" & SERVER & ";Database=" & DATABASE, "Database=" & DATABASE}
            Dim At = Row.IndexOf("="c)
            Statements.Add("INSERT INTO ""Register"" VALUES('AL_CON', 'Vision:" & Row.Substring(0, At) & "', '" & Row.Substring(At + 1) & "')")
        Next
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
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            Key.SetValue("ClientDatabaseProvider", "Mono.Data.Sqlite")
            Key.SetValue("ClientDatabaseConnectionString", Store)
        End Using

        Needle = New Agora.Needle.Main
        Dim Direct = Needle.Agora.Direct
        Direct.System.SilentRunning = True
        Dim Message As String = ""
        Assert.That(WhileShown(Sub(f)
                               End Sub, Function() Direct.System.ClientStart(Message)), [Is].True, Message)
        ' The engine's own start steps after its key check (Friend members, reached as the engine's
        ' tests reach them), then the gateway's Fenteno objects as its session start builds them.
        Dim Base = Member(Direct.LocalClient.Engine, "EngineBase")
        Direct.LocalClient.Engine.System.SilentRunning = True
        Dim Result = WhileShown(Sub(f)
                                End Sub,
                                Function()
                                    Base.GetType().GetMethod("Main").Invoke(Base, Nothing)
                                    Dim Control = Member(Base, "ec")
                                    Control.GetType().GetField("Application").SetValue(Control, Agora.Engine.csEngineConstants.LS_APPLICATION.IS_XL)
                                    Return CType(Base.GetType().GetMethod("SystemStart").Invoke(Base, New Object() {False}), Agora.Engine.csEngineConstants.LS_START)
                                End Function)
        Assert.That(Result, [Is].EqualTo(Agora.Engine.csEngineConstants.LS_START.IS_OK), Direct.LocalClient.Engine.System.SilentRunningErrorMessage)
        ' The session the gateway records once the engine has started.
        Dim Session = Guid.NewGuid().ToString()
        GetType(Agora.Gateway.csSystem).GetField("_SessionID", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Direct.System, Session)
        Direct.LocalClient.Engine.System.SessionId = Session
        With Direct.Fenteno
            .System = New Agora.Gateway.csAlriVikystem : Initialise(.System, Direct)
            .Product = New Agora.Gateway.csFentenoProduct : Initialise(.Product, Direct)
            .Table = New Agora.Gateway.csFentenoTable : Initialise(.Table, Direct)
            .Query = New Agora.Gateway.csFentenoQuery : Initialise(.Query, Direct)
        End With
        WhileShown(Of Object)(Sub(f)
                              End Sub,
                              Function() Direct.LocalClient.Engine.User.Create("ANNA", "Anna Analyst", "secret1", Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
    End Sub

    <OneTimeTearDown()>
    Public Sub EngineStop()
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

End Class
