Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' A gateway session in local mode behind the engine's licence gate, shared by the gateway's and
''' the common UI's tests: the engine's server tables and sample product (017's src/Database
''' scripts) in a MariaDB database of their own (ODBC driver "MariaDB Unicode"), the client
''' settings store and the install folder as the setup leaves them (HKLM Software\Vision\LsAgEg10),
''' then the engine's start steps after its development-key check (its Main, the application
''' recorded, its SystemStart) and the gateway's session objects as its SessionStart builds them
''' after that check. The key check itself stays closed. One user, ANNA / secret1, is made.
''' </summary>
Public Class LocalSession

    Private Const LS_REG_KEY As String = "Software\Vision\LsAgEg10"
    Public Const SERVER As String = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;UID=agora;PWD=agora"
    Public DATABASE As String
    Public Client As Global.Agora.Gateway.csAgora
    Public Messages As New List(Of String)
    Private mDir As String
    Private mSaved As New Dictionary(Of String, Object)
    Private mProductDatabase As String

    Public Shared Sub SqlRun(ByVal ConnectionString As String, ByVal Script As String)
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

    Private Shared Function Script(ByVal Name As String) As String
        Return File.ReadAllText(Path.Combine(NUnit.Framework.TestContext.CurrentContext.TestDirectory, Name))
    End Function

    ''' <summary>
    ''' Runs Work while a timer on this thread closes every window that comes up (the engine's
    ''' message boxes); their texts go to Messages.
    ''' </summary>
    Public Function Dismissing(Of T)(ByVal Work As Func(Of T)) As T
        Dim Ticker As New Timer With {.Interval = 200}
        Dim Before As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        AddHandler Ticker.Tick, Sub()
                                    For Each F As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                        If Before.Contains(F) Then Continue For
                                        Dim Field = F.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                        Messages.Add(F.Text & ": " & If(Field Is Nothing, "", CStr(Field.GetValue(F))))
                                        F.Close()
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

    Private Shared Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Dim Type = Target.GetType()
        Do
            Dim Field = Type.GetField(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            If Field IsNot Nothing Then Return Field.GetValue(Target)
            Type = Type.BaseType
        Loop
    End Function

    Private Sub Initialise(ByVal Target As Object)
        Target.GetType().GetMethod("Initialize", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Target, New Object() {Client})
    End Sub

    ''' <summary>The install folder and client settings store as the setup leaves them (on the database DatabaseName where one is named).</summary>
    Public Sub InstallPrepare(Optional ByVal DatabaseName As String = Nothing)
        DATABASE = If(DatabaseName, "AGORA_GATEWAY_TEST_" & Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper)
        SqlRun(SERVER, "CREATE DATABASE " & DATABASE)
        SqlRun(SERVER & ";Database=" & DATABASE, Script("Engine.sql") & ";" & Script("SampleProduct.sql"))

        mDir = Path.Combine(Path.GetTempPath(), "agora_gateway_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(mDir)
        File.WriteAllBytes(Path.Combine(mDir, "VSetupSQS.exe"), New Byte() {})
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
            For Each Item In {"ClientDatabaseProvider", "ClientDatabaseConnectionString", "ProgInstallDir"}
                mSaved(Item) = Key.GetValue(Item)
            Next
            Key.SetValue("ClientDatabaseProvider", "Mono.Data.Sqlite")
            Key.SetValue("ClientDatabaseConnectionString", Store)
            Key.SetValue("ProgInstallDir", mDir)
            ' Mono writes registry changes to its store a few seconds later; a served engine reads them now.
            Key.Flush()
        End Using
    End Sub

    ''' <summary>
    ''' A further product beside Vision as a DataLink install leaves it, for the engine to find at its
    ''' start: its product definition file (Code.PRO, in the layout the engine's ConnectSettingsLoad
    ''' reads; description Code in capitals; serial index 4, 5, ... in the order made) in a DataLink
    ''' folder under the engine's settings folder (HKLM JetWorkFileDir, in the install folder), its
    ''' connection on the sample database, which holds the tables of the sample products SS4 and SS5
    ''' (SampleProduct.sql), or on the database ProductDatabase where one is named. It has no module file,
    ''' so the engine gives it its one default module, 1. Stop puts the registry value back.
    ''' </summary>
    Public Sub ProductPrepare(ByVal Code As String, Optional ByVal ProductDatabase As String = Nothing)
        Dim Settings = Path.Combine(mDir, "Settings")
        Dim DataLink = Path.Combine(Settings, "LsAlchemy", Code.ToUpper)
        Directory.CreateDirectory(DataLink)
        Using W As New BinaryWriter(File.Create(Path.Combine(DataLink, Code & ".PRO")))
            Dim Text = Sub(t As String)
                           W.Write(CShort(t.Length))
                           W.Write(t.ToCharArray())
                       End Sub
            Text("RENVEREX ALCHEMY PRODUCT DEF") : Text("1") : W.Write(CShort(0))
            Text(Code) : Text(Code.ToUpper) : Text("1") : Text("MYSQL") : W.Write(3 + Directory.GetDirectories(Path.GetDirectoryName(DataLink)).Length) : Text("") : W.Write(3)
            Text(SERVER & ";Database=" & If(ProductDatabase, DATABASE)) : Text(If(ProductDatabase, DATABASE)) : Text("agora") : Text("")
            W.Write(0) : Text("") : W.Write(DateTime.Now.ToOADate())
            For i = 1 To 8 : Text("") : Next
            W.Write(DateTime.Now.ToOADate()) : W.Write(0)
            W.Write(0) : W.Write(0) : W.Write(CShort(0))
            For i = 1 To 20 : W.Write(CShort(0)) : Next
        End Using
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            If Not mSaved.ContainsKey("JetWorkFileDir") Then mSaved("JetWorkFileDir") = Key.GetValue("JetWorkFileDir")
            Key.SetValue("JetWorkFileDir", Settings & "/")
            Key.Flush()
        End Using
    End Sub

    ''' <summary>Runs one statement on the client settings store (SQLite) that InstallPrepare made.</summary>
    Public Sub ClientRun(ByVal Statement As String)
        Using Con = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            Con.ConnectionString = "Data Source=" & Path.Combine(mDir, "client.db")
            Con.Open()
            Using Cmd = Con.CreateCommand()
                Cmd.CommandText = Statement
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prepared (with a second product, Product, where one is named, on its own database ProductDatabase
    ''' where one is named; on the database DatabaseName where one is named), then a gateway session in local mode as a passed key check leaves it, with
    ''' ANNA made.
    ''' </summary>
    Public Shared Function Start(Optional ByVal Product As String = Nothing, Optional ByVal ProductDatabase As String = Nothing, Optional ByVal DatabaseName As String = Nothing) As LocalSession
        Dim S As New LocalSession
        S.InstallPrepare(DatabaseName)
        If Product IsNot Nothing Then S.ProductPrepare(Product, ProductDatabase)
        S.Client = New Global.Agora.Gateway.csAgora
        Dim Direct = S.Client
        Direct.System.SilentRunning = True
        Dim Message As String = ""
        NUnit.Framework.Assert.That(S.Dismissing(Function() Direct.System.ClientStart(Message)), NUnit.Framework.Is.True, Message)
        Direct.LocalClient.Engine.System.SilentRunning = True
        Dim Base = Member(Direct.LocalClient.Engine, "EngineBase")
        Dim Result = S.Dismissing(Function()
                                      Base.GetType().GetMethod("Main").Invoke(Base, Nothing)
                                      Dim Control = Member(Base, "ec")
                                      Control.GetType().GetField("Application").SetValue(Control, Global.Agora.Engine.csEngineConstants.LS_APPLICATION.IS_XL)
                                      Return CType(Base.GetType().GetMethod("SystemStart").Invoke(Base, New Object() {False}), Global.Agora.Engine.csEngineConstants.LS_START)
                                  End Function)
        NUnit.Framework.Assert.That(Result, NUnit.Framework.Is.EqualTo(Global.Agora.Engine.csEngineConstants.LS_START.IS_OK), Direct.LocalClient.Engine.System.SilentRunningErrorMessage & " / " & String.Join(" / ", S.Messages))
        ' What the gateway's SessionStart does after the engine's start returned IS_OK.
        Dim Id = Guid.NewGuid().ToString()
        Direct.System.GetType().GetField("_SessionID", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Direct.System, Id)
        Direct.System.GetType().GetField("_ApplicationID", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Direct.System, Global.Agora.Engine.csEngineConstants.LS_APPLICATION.IS_XL)
        Direct.LocalClient.Engine.System.SessionId = Id
        With Direct.Fenteno
            .System = New Global.Agora.Gateway.csAlriVikystem : S.Initialise(.System)
            .Product = New Global.Agora.Gateway.csFentenoProduct : S.Initialise(.Product)
            .Table = New Global.Agora.Gateway.csFentenoTable : S.Initialise(.Table)
            .Query = New Global.Agora.Gateway.csFentenoQuery : S.Initialise(.Query)
            .Tree = New Global.Agora.Gateway.csFentenoTree : S.Initialise(.Tree)
            .Category = New Global.Agora.Gateway.csFentenoCategory : S.Initialise(.Category)
        End With
        With Direct.Store
            .Server = New Global.Agora.Gateway.csStoreServer : S.Initialise(.Server)
            .Server.Blob = New Global.Agora.Gateway.csStoreServerBlob : S.Initialise(.Server.Blob)
        End With
        S.Dismissing(Function() Direct.LocalClient.Engine.User.Create("ANNA", "Anna Analyst", "secret1", Global.Agora.Engine.csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
        Return S
    End Function

    ''' <summary>Started (with a second product, Product, where one is named, on ProductDatabase where one is named; on the database DatabaseName where one is named), and ANNA logged on through the gateway.</summary>
    Public Shared Function LoggedOn(Optional ByVal Product As String = Nothing, Optional ByVal ProductDatabase As String = Nothing, Optional ByVal DatabaseName As String = Nothing) As LocalSession
        Dim S = Start(Product, ProductDatabase, DatabaseName)
        Dim Message As String = "", Developer As String = ""
        Dim Result = S.Dismissing(Function() S.Client.Users.Logon("ANNA", "secret1", Global.Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, Message, Developer))
        NUnit.Framework.Assert.That(Result, NUnit.Framework.Is.EqualTo(Global.Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK), Message & " / " & Developer & " / " & String.Join(" / ", S.Messages))
        Return S
    End Function

    ''' <summary>
    ''' Started, with the engine's super user (system / secret0, "Super" profile) made as the setup
    ''' makes it, and logged on through the gateway as the administrator.
    ''' </summary>
    Public Shared Function AdminLoggedOn() As LocalSession
        Dim S = Start()
        S.SuperUserCreate()
        Dim Message As String = "", Developer As String = ""
        Dim Result = S.Dismissing(Function() S.Client.Users.Logon("system", "secret0", Global.Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_ONLY, 0, Message, Developer))
        NUnit.Framework.Assert.That(Result, NUnit.Framework.Is.EqualTo(Global.Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK), Message & " / " & Developer & " / " & String.Join(" / ", S.Messages))
        Return S
    End Function

    Public Sub SuperUserCreate()
        Dim Engine = Client.LocalClient.Engine
        Dismissing(Function() Engine.User.Create(Engine.User.SuperUser, "System", "secret0", Engine.User.ProfileUserSUPER, True, 0, "", 0, False, False))
    End Sub

    Public Sub [Stop]()
        Try
            SqlRun(SERVER, "DROP DATABASE IF EXISTS " & DATABASE)
        Catch
        End Try
        Try
            If mProductDatabase IsNot Nothing Then SqlRun(SERVER, "DROP DATABASE IF EXISTS " & mProductDatabase)
        Catch
        End Try
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LS_REG_KEY)
            For Each Item In mSaved
                If Item.Value Is Nothing Then Key.DeleteValue(Item.Key, False) Else Key.SetValue(Item.Key, Item.Value)
            Next
        End Using
        Try
            Directory.Delete(mDir, True)
        Catch
        End Try
    End Sub

End Class
