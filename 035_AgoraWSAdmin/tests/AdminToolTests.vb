Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' The admin tool as wnMain joins it: its shared Admin and Alrivik clients point at a copy of the
''' 036 web folder served by WebHost on 127.0.0.1, and its own forms read and set the service.
''' </summary>
<TestFixture()>
Public Class AdminToolTests

    Private mProcess As Process
    Private mRoot As String
    Private mUrl As String

    Private Shared ReadOnly Common As Type = GetType(Global.Agora.WS.Admin.wnMain).Assembly.GetType("Agora.WS.Admin.Common")

    Private Shared Function Shared_(ByVal Name As String) As Object
        Return Common.GetField(Name, BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing)
    End Function

    Private Shared Function Member(ByVal Form As Object, ByVal Name As String) As Object
        Return Form.GetType.GetField("_" & Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Private Shared Sub Click(ByVal Form As Object, ByVal Handler As String)
        Form.GetType.GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, New Object() {Nothing, Nothing})
    End Sub

    <OneTimeSetUp()>
    Public Sub ServiceStart()
        Dim Tests = TestContext.CurrentContext.TestDirectory
        Dim Source = Path.GetFullPath(Path.Combine(Tests, "..", "..", "..", "..", "036_AgoraWS", "src"))
        mRoot = Path.Combine(Path.GetTempPath(), "agora_wsadmin_test_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(mRoot, "bin"))
        For Each Name In {"web.config", "Global.asax", "Alrivik.asmx", "Admin.asmx"}
            File.Copy(Path.Combine(Source, Name), Path.Combine(mRoot, Name))
        Next
        ' wnMain lower-cases the URL it is given and a Windows server finds the page in any case;
        ' this file system does not, so the copy also holds the pages under their lower-case names.
        For Each Name In {"Alrivik.asmx", "Admin.asmx"}
            File.Copy(Path.Combine(Source, Name), Path.Combine(mRoot, Name.ToLower()))
        Next
        For Each Name In Directory.GetFiles(Path.Combine(Source, "bin"))
            File.Copy(Name, Path.Combine(mRoot, "bin", Path.GetFileName(Name)))
        Next
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
        Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(Tests, "WebHost.exe") & """ --address 127.0.0.1 --port " & Port & " --root """ & mRoot & """")
        Start.UseShellExecute = False
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Start.EnvironmentVariables.Remove("DISPLAY")
        ' The service keeps its tuning in the registry, which Mono stores under HOME: one of its own.
        Start.EnvironmentVariables("HOME") = Path.Combine(mRoot, "home")
        mProcess = Process.Start(Start)
        For Attempt = 1 To 100
            Try
                Using Client As New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next

        ' As wnMain's Connect does with the URL picked in its list.
        Dim Main As New Global.Agora.WS.Admin.wnMain
        CType(Member(Main, "cbWebServiceURL"), ComboBox).Text = "http://127.0.0.1:" & Port & "/Alrivik.asmx"
        mUrl = Trim(CType(Member(Main, "cbWebServiceURL"), ComboBox).Text).ToLower()
        CType(Shared_("Agora_Fenteno"), Global.Agora.WS.Admin.Agora.Alrivik.Alrivik).Url = Replace(mUrl, "/Admin".ToLower(), "/Alrivik")
        CType(Shared_("Agora_Admin"), Global.Agora.WS.Admin.Agora.Admin.Admin).Url = Replace(mUrl, "/Alrivik".ToLower(), "/Admin")
    End Sub

    <OneTimeTearDown()>
    Public Sub ServiceStop()
        Try
            If Not mProcess.HasExited Then mProcess.Kill()
            mProcess.WaitForExit(10000)
        Catch ex As InvalidOperationException
        End Try
        Try
            Directory.Delete(mRoot, True)
        Catch
        End Try
    End Sub

    Private Shared Function StateValue(ByVal Form As Object, ByVal Name As String) As String
        For Each Row As ListViewItem In CType(Member(Form, "lvState"), ListView).Items
            If Row.Text = Name Then Return Row.SubItems(1).Text
        Next
        Return Nothing
    End Function

    <Test()>
    Public Sub SessionReportFillsTheStandardWindow()
        Using Standard As New Global.Agora.WS.Admin.wnStandard
            Click(Standard, "cmRefresh_Click")
            Dim Engine = Path.Combine(mRoot, "bin", "Agora.Engine.dll")
            Assert.AreEqual(AssemblyName.GetAssemblyName(Engine).Version.ToString, StateValue(Standard, "Version Build"))
            Assert.AreEqual("0", StateValue(Standard, "Sessions Active Count"))
            Assert.AreEqual(5, CType(Member(Standard, "lvWorkers"), ListView).Columns.Count)
        End Using
    End Sub

    ''' <summary>
    ''' wnSettings' Apply sends AdminTuneSet; the service keeps the values in its registry store and
    ''' the session report, as wnStandard shows it, reads them back.
    ''' </summary>
    <Test()>
    Public Sub SettingsApplyIsReadBackByTheReport()
        Using Settings As New Global.Agora.WS.Admin.wnSettings
            CType(Member(Settings, "TxMaxThreads"), TextBox).Text = "7"
            CType(Member(Settings, "TxMinThreads"), TextBox).Text = "3"
            CType(Member(Settings, "TxTimeout"), TextBox).Text = "42"
            Click(Settings, "cmApply_Click")
        End Using
        Using Standard As New Global.Agora.WS.Admin.wnStandard
            Click(Standard, "cmRefresh_Click")
            Assert.AreEqual("7", StateValue(Standard, "Thread Max"))
            Assert.AreEqual("3", StateValue(Standard, "Thread Min"))
            Assert.AreEqual("42", StateValue(Standard, "Sessions Default Timeout minutes"))
        End Using
        ' Mono writes its registry store out a moment after a change.
        Dim Values = Path.Combine(mRoot, "home", ".mono", "registry", "CurrentUser", "software", "fenteno query services", "values.xml")
        For Attempt = 1 To 50
            If File.Exists(Values) AndAlso File.ReadAllText(Values).Contains(">42<") Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Dim Store = File.ReadAllText(Values)
        StringAssert.Contains(">7<", Store)
        StringAssert.Contains(">42<", Store)
    End Sub

    ''' <summary>
    ''' The restart call (wnStandard's Restart Server): the service starts its session list anew and
    ''' reads its tuning back from the registry store.
    ''' </summary>
    <Test()>
    Public Sub RestartCallResetsTheService()
        Dim Admin = CType(Shared_("Agora_Admin"), Global.Agora.WS.Admin.Agora.Admin.Admin)
        Dim Before = Admin.AdminSessionReportGet()
        Threading.Thread.Sleep(1100)
        CType(Shared_("Agora_Fenteno"), Global.Agora.WS.Admin.Agora.Alrivik.Alrivik).Reset("")
        Dim After = Admin.AdminSessionReportGet()
        Assert.Greater(After.StartedAt, Before.StartedAt)
        Assert.AreEqual(Before.Worker.LimitMax, After.Worker.LimitMax)
        Assert.AreEqual(Before.Sessions.DefaultTimeOutMinutes, After.Sessions.DefaultTimeOutMinutes)
    End Sub

End Class
