Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO

''' <summary>
''' Needle's jobs through its facade Main: the dialogs it opens and the Fenteno data access, with
''' the engine started against its server tables and sample product (017's src/Database scripts)
''' in a MariaDB database of its own, reached through ODBC (driver "MariaDB Unicode"). The engine's
''' development-key check stays closed: the fixture begins from the state a passed check leaves
''' (the engine's Main run, the application recorded, its SystemStart) and the gateway's Fenteno
''' objects built as its session start builds them after that check.
''' </summary>
<TestFixture(), Apartment(Threading.ApartmentState.STA)>
Public Class NeedleTests

    Private Const LS_REG_KEY As String = "Software\Vision\LsAgEg10"
    Private Const SERVER As String = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;UID=agora;PWD=agora"
    Private DATABASE As String
    Private mDir As String
    Private Needle As Agora.Needle.Main

    Private Shared Sub SqlRun(ByVal ConnectionString As String, ByVal Script As String)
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
        Return File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, Name))
    End Function

    ''' <summary>
    ''' Runs Work while a timer hands each newly opened form to Handle (on the UI thread), then
    ''' closes any form still open so that Work always returns.
    ''' </summary>
    Private Shared Function WhileShown(Of T)(ByVal Handle As Action(Of Form), ByVal Work As Func(Of T)) As T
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

    Private Shared Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Dim Type = Target.GetType()
        Do
            Dim Field = Type.GetField(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            If Field IsNot Nothing Then Return Field.GetValue(Target)
            Type = Type.BaseType
        Loop
    End Function

    Private Shared Sub Initialise(ByVal Target As Object, ByVal Direct As Agora.Gateway.csAgora)
        Target.GetType().GetMethod("Initialize", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Target, New Object() {Direct})
    End Sub

    <OneTimeSetUp()>
    Public Sub EngineStart()
        DATABASE = "AGORA_NEEDLE_TEST_" & Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
        SqlRun(SERVER, "CREATE DATABASE " & DATABASE)
        SqlRun(SERVER & ";Database=" & DATABASE, Script("Engine.sql") & ";" & Script("SampleProduct.sql"))

        mDir = Path.Combine(Path.GetTempPath(), "agora_needle_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(mDir)
        Dim Store = "Data Source=" & Path.Combine(mDir, "client.db")
        Dim Statements As New List(Of String)
        For Each Statement In Script("ClientSettings.sql").Split(";"c)
            Dim Command = String.Join(vbLf, Statement.Split(CChar(vbLf)).Where(Function(l) Not l.Trim.StartsWith("--")))
            If Command.Trim <> "" Then Statements.Add(Command)
        Next
        For Each Row In {"ProductCode=Vision", "ProductDesc=Vision", "Engine=MYSQL", "Enabled=Yes", "Visible=Yes", "Status=0",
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

    <Test()>
    Public Sub LookupReturnsTheChosenRow()
        Dim Data As New Agora.Needle.Lookup.DetailBasic
        Data.Text = "Customers"
        Data.ColumnHeader = {New Agora.Needle.Lookup.ColumnItem With {.Text = "Code", .Width = 60}, New Agora.Needle.Lookup.ColumnItem With {.Text = "Name"}}
        Data.Item = {New Agora.Needle.Lookup.DataItem With {.Value = {"C001", "Alder"}},
                     New Agora.Needle.Lookup.DataItem With {.Value = {"C002", "Birch"}}}
        Data.WindowMetrics = New Agora.Needle.WindowMetricDetail("NeedleTests", "wmLookup")
        Dim Shown As String = ""
        Dim Chosen = WhileShown(Sub(f)
                                    Dim Form = DirectCast(f, Agora.Needle.LookupBasic)
                                    Shown = Form.Text & "|" & Form.lvItem.Items.Count
                                    Dim Row = Form.lvItem.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "C002")
                                    Row.Selected = True
                                    Form.Controls.Find("cmdOk", True)(0).Select()
                                    DirectCast(Form.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                End Sub,
                                Function() Needle.Lookup(Data))
        Assert.That(Shown, [Is].EqualTo("Customers|2"))
        Assert.That(Chosen(0).SubItems(1).Text, [Is].EqualTo("Birch"))
    End Sub

    <Test()>
    Public Sub LookupCancelledGivesNothing()
        Dim Data As New Agora.Needle.Lookup.DetailBasic
        Data.ColumnHeader = {New Agora.Needle.Lookup.ColumnItem With {.Text = "Code"}}
        Data.Item = {New Agora.Needle.Lookup.DataItem With {.Value = {"C001"}}}
        Data.WindowMetrics = New Agora.Needle.WindowMetricDetail("NeedleTests", "wmLookup")
        Dim Chosen = WhileShown(Sub(f) DirectCast(f.Controls.Find("cmdCancel", True)(0), Button).PerformClick(),
                                Function() Needle.Lookup(Data))
        Assert.That(Chosen, [Is].Null)
    End Sub

    <Test()>
    Public Sub ReportShowsTheTextInTheViewer()
        Dim Shown As String = ""
        WhileShown(Sub(f)
                       Dim Viewer = DirectCast(f, Agora.Needle.TextViewer)
                       Shown = Viewer.Text & "|" & Viewer.txtMessage.Text
                   End Sub,
                   Function()
                       Needle.Report("Validation", New Agora.Needle.WindowMetricDetail("NeedleTests", "wmReport"), "Line one" & vbCrLf & "Line two", Sub(s, e)
                                                                                                                                                   End Sub)
                       Return 0
                   End Function)
        Assert.That(Shown, [Is].EqualTo("Validation|Line one" & vbCrLf & "Line two"))
    End Sub

    <Test()>
    Public Sub InputMessageBoxReturnsTheTypedTextOrCancel()
        Dim Cancelled As Boolean = True
        Dim Answer = WhileShown(Sub(f)
                                    Dim Box = DirectCast(f, Agora.Needle.frmInputBox)
                                    Assert.That(Box.lblPrompt.Text, [Is].EqualTo("Budget name?"))
                                    Assert.That(Box.txtInput.Text, [Is].EqualTo("Draft"))
                                    Box.txtInput.Text = "Budget 2027"
                                    Box.cmdOK.PerformClick()
                                End Sub,
                                Function() Needle.InputMessageBox("Budget name?", "Draft", Cancelled, Nothing, "Name"))
        Assert.That({Answer, Cancelled.ToString}, [Is].EqualTo({"Budget 2027", "False"}))

        Answer = WhileShown(Sub(f) DirectCast(f, Agora.Needle.frmInputBox).cmdCancel.PerformClick(),
                            Function() Needle.InputMessageBox("Budget name?", "Draft", Cancelled, Nothing, "Name"))
        Assert.That({Answer, Cancelled.ToString}, [Is].EqualTo({"", "True"}))
    End Sub

    <Test()>
    Public Sub InputComboBoxReturnsTheIndexOfTheChosenValue()
        Dim Cancelled As Boolean = True
        Dim Shown As String = ""
        Dim Index = WhileShown(Sub(f)
                                   Dim Box = DirectCast(f, Agora.Needle.frmInputCombo)
                                   Shown = Box.cboItems.Items.Count & "|" & Box.cboItems.Text & "|" & Box.cmdHelp.Visible
                                   Box.cboItems.SelectedIndex = 2
                                   Box.cmdOK.PerformClick()
                               End Sub,
                               Function() Needle.InputComboBox("Field?", New List(Of String)({"Region", "Balance", "Name"}), 1, Cancelled, "Fields"))
        Assert.That({Shown, Index.ToString, Cancelled.ToString}, [Is].EqualTo({"3|Balance|False", "2", "False"}))

        Index = WhileShown(Sub(f) DirectCast(f, Agora.Needle.frmInputCombo).cmdCancel.PerformClick(),
                           Function() Needle.InputComboBox("Field?", New List(Of String)({"Region"}), 0, Cancelled))
        Assert.That({Index.ToString, Cancelled.ToString}, [Is].EqualTo({"-1", "True"}))
    End Sub

    <Test()>
    Public Sub AboutShowsTheLicenceAsTheEngineReportsIt()
        Dim Serial = Needle.Agora.Direct.System.SerialisationDetailsGet
        Dim Shown As String = ""
        WhileShown(Sub(f)
                       Dim About = DirectCast(f, Agora.Needle.frmAbout)
                       Shown = About.lblProductName.Text & "|" & About.lblLicenseInfo.Text
                       About.cmdClose.PerformClick()
                   End Sub,
                   Function()
                       Needle.ShowAbout("Budget Q&A", New Drawing.Icon(Drawing.SystemIcons.Application, 32, 32), True)
                       Return 0
                   End Function)
        Assert.That(Shown, Does.StartWith("Budget Q&&A ("))
        Assert.That(Shown, Does.Contain(" : " & Serial.Licensee & vbCrLf))
        Assert.That(Shown.Contains(Needle.Agora.Translate("@DEMO_MODE") & " / " & Serial.LicenseeNo), [Is].EqualTo(Serial.ModeDemo))
        If Serial.ExpiryDate <> Nothing Then Assert.That(Shown, Does.Contain(Serial.ExpiryDate.ToString("D")))
        Assert.That(Shown, Does.Contain(Needle.Agora.Direct.LocalClient.Engine.System.EngineVersion))
    End Sub

    <Test()>
    Public Sub MessageBoxExReturnsTheClickedButton()
        Dim Clicked = WhileShown(Sub(f)
                                     Dim Box = DirectCast(f, Agora.Needle.MessageBoxEx)
                                     Box.Controls.Find("flpButtons", True)(0).Controls.Cast(Of Button).First(Function(b) b.Text = "Skip").PerformClick()
                                 End Sub,
                                 Function() New Agora.Needle.MessageBoxEx("Workbook changed", "Save", New List(Of String)({"Save", "Skip", "Cancel"}), Nothing, 2, 0).Show())
        Assert.That(Clicked, [Is].EqualTo(1))
    End Sub

    <Test()>
    Public Sub TheSystemFormHoldsTheSystemIcons()
        Assert.That(Needle.SystemIcons.ImageList.Images.Count, [Is].EqualTo(1))
    End Sub

    <Test()>
    Public Sub FentenoReadsRowsFromTheSampleDatabase()
        Assert.That(Needle.Agora.User.LogOn("ANNA", "secret1"), [Is].True)
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_NAME")
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "SOUTH", Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Sql As String = Nothing
        Needle.Agora.Direct.LocalClient.DTO.Query.ConvertQueryToSQL(Query, Sql)
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        Assert.That(Needle.Agora.Fenteno.QueryExecuteAlchemySql(Sql, Rows), [Is].True, Sql)
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0))).ToArray(), [Is].EqualTo({"Birch Supplies"}))
        Assert.That(Needle.Agora.Fenteno.QueryExecuteAlchemySql("SELECT NOTHING FROM NOWHERE", Rows), [Is].False)
    End Sub

    <Test()>
    Public Sub FentenoOpensRecordsetsOverAdo()
        Dim Connection As New ADODB.Connection
        Connection.Open(SERVER & ";Database=" & DATABASE)
        Dim Rs As ADODB.Recordset = Nothing
        Assert.That(Needle.Agora.Fenteno.ConnectionOpenRecordSet(Connection, Rs, "SELECT CUST_CODE, BALANCE FROM SA_CUSTOMER ORDER BY CUST_CODE"), [Is].True)
        Dim Codes As New List(Of String)
        Do While Not Rs.EOF
            Codes.Add(CStr(Rs.Fields("CUST_CODE").Value))
            Rs.MoveNext()
        Loop
        Needle.Agora.Fenteno.RecordSetWrapup(Rs)
        Assert.That(Codes, [Is].EqualTo({"C001", "C002", "C003"}))
        Needle.Agora.Fenteno.ConnectionClose(Connection)
    End Sub

    <Test()>
    Public Sub NestedTransactionsCommitOnceAndRollBackTogether()
        Dim Connection As New ADODB.Connection
        Connection.Open(SERVER & ";Database=" & DATABASE)
        Dim Fenteno = Needle.Agora.Fenteno
        Fenteno.ConnectionBeginTransaction(Connection)
        Fenteno.ConnectionBeginTransaction(Connection)
        Assert.That(Fenteno.ConnectionExecute(Connection, "UPDATE SA_CUSTOMER SET CUST_NAME = 'Alder Two' WHERE CUST_CODE = 'C001'"), [Is].True)
        Fenteno.ConnectionCommit(Connection)
        Fenteno.ConnectionRollback(Connection)
        Dim Rs As ADODB.Recordset = Nothing
        Fenteno.ConnectionOpenRecordSet(Connection, Rs, "SELECT CUST_NAME FROM SA_CUSTOMER WHERE CUST_CODE = 'C001'")
        Assert.That(CStr(Rs.Fields(0).Value), [Is].EqualTo("Alder Trading"))
        Fenteno.RecordSetWrapup(Rs)
        Fenteno.ConnectionClose(Connection)
    End Sub

End Class
