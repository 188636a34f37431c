Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports NUnit.Framework
Imports Agora.DataProvider
Imports Local = Agora.WS.Tests

''' <summary>
''' The provider against the web service (036) served by WebHost on 127.0.0.1 behind the licence
''' gate: a copy of 036's web folder whose web.config loads 036's PassedGate module, and the sample
''' database and user ANNA that LocalSession (018) makes. 036's WebService helper reads its folder
''' beside its own test assembly, so the copy is made here.
''' </summary>
<TestFixture>
Public Class ServedProviderTests

    ''' <summary>
    ''' Supplies the database and user that the served service reads; it is stopped last in
    ''' ServiceStop.
    ''' </summary>
    Private mLocal As Local.LocalSession
    ''' <summary>
    ''' A temporary web root, made unique per run by a GUID and deleted in teardown.
    ''' </summary>
    Private mRoot As String
    Private mHost As Process
    Private mUrl As String

    <OneTimeSetUp>
    Public Sub ServiceStart()
        mLocal = Local.LocalSession.Start()
        mLocal.SuperUserCreate()
        Dim Tests = TestContext.CurrentContext.TestDirectory
        ' The service source is found four levels above the test output directory, so this depends
        ' on that folder layout.
        Dim Source = Path.GetFullPath(Path.Combine(Tests, "..", "..", "..", "..", "036_AgoraWS", "src"))
        mRoot = Path.Combine(Path.GetTempPath(), "agora_dataprovider_test_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(mRoot, "bin"))
        For Each Name In {"web.config", "Global.asax", "Alrivik.asmx", "Admin.asmx"}
            File.Copy(Path.Combine(Source, Name), Path.Combine(mRoot, Name))
        Next
        Dim Gate = GetType(Local.PassedGate)
        ' Every file in the source bin folder is copied, plus the assembly that holds the gate
        ' type; overwrite is on so that assembly can replace a file of the same name.
        For Each Name In Directory.GetFiles(Path.Combine(Source, "bin")).Concat({Gate.Assembly.Location})
            File.Copy(Name, Path.Combine(mRoot, "bin", Path.GetFileName(Name)), True)
        Next
        Dim Config = Path.Combine(mRoot, "web.config")
        ' An httpModules entry is put just before the closing system.web tag, naming the gate by
        ' full type name and assembly name; if that tag is absent, Replace changes nothing and no
        ' module is loaded.
        File.WriteAllText(Config, File.ReadAllText(Config).Replace("</system.web>",
            "<httpModules><add name=""PassedGate"" type=""" & Gate.FullName & ", " & Gate.Assembly.GetName().Name & """ /></httpModules></system.web>"))
        ' Binding port 0 lets the system pick a free port; the listener is stopped at once so
        ' WebHost can bind that port.
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
        Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(Tests, "WebHost.exe") & """ --address 127.0.0.1 --port " & Port & " --root """ & mRoot & """")
        Start.UseShellExecute = False
        ' Asks Mono to map file paths without regard to case for the host process.
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Start.EnvironmentVariables.Remove("DISPLAY")
        mHost = Process.Start(Start)
        mUrl = "http://127.0.0.1:" & Port & "/Alrivik.asmx"
        ' Polls up to 100 times, 200 ms apart (about 20 seconds), until a TCP connect succeeds; if
        ' none does, setup ends quietly and the tests then fail at Open.
        For Attempt = 1 To 100
            Try
                Using Client As New TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    <OneTimeTearDown>
    Public Sub ServiceStop()
        ' The host is killed only while it is still running, and teardown waits up to 10 seconds
        ' for it to exit before the web root is deleted.
        If mHost IsNot Nothing AndAlso Not mHost.HasExited Then mHost.Kill()
        If mHost IsNot Nothing Then mHost.WaitForExit(10000)
        If mRoot IsNot Nothing Then Directory.Delete(mRoot, True)
        If mLocal IsNot Nothing Then mLocal.Stop()
    End Sub

    <Test>
    Public Sub AFentenoSqlWithABoundParameterReadsItsRowsOverTheService()
        Dim Con As New LsAgConnection("URL=" & mUrl & ";USERNAME=ANNA;PASSWORD=secret1;LANGUAGE=ENGLISH")
        Try
            Con.Open()
        Catch ex As InvalidOperationException
            ' A failed open is reported together with the gate's log from the web root, when that
            ' log exists.
            Assert.Fail(ex.Message & " / " & If(File.Exists(Path.Combine(mRoot, "gate.log")), File.ReadAllText(Path.Combine(mRoot, "gate.log")), ""))
        End Try
        Dim Cmd = Con.CreateCommand()
        Cmd.CommandText = "SET QUERYMODE DETAIL_REPORT" & vbCrLf &
            "SELECT [Vision.SA_CUSTOMER.CUST_CODE], [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER] " &
            "WHERE [Vision.SA_CUSTOMER.REGION] = @Region"
        ' The region value reaches the query through the @Region parameter rather than being
        ' written into the text.
        Cmd.Parameters.Add(New LsAgParameter("@Region", DbType.String) With {.Value = "SOUTH"})
        Dim Rows As New List(Of String)
        Using Reader = Cmd.ExecuteReader()
            Assert.That(Reader.FieldCount, [Is].EqualTo(2))
            ' Only one result set is expected, so NextResult returns False before any row is read.
            Assert.That(Reader.NextResult(), [Is].False)
            While Reader.Read()
                Rows.Add(Reader.GetString(0) & "|" & CStr(Reader.GetValue(1)))
            End While
        End Using
        ' The sample data holds exactly one customer in the bound region.
        Assert.That(Rows, [Is].EqualTo({"C002|Birch Supplies"}))
        Cmd.Dispose()
        ' Disposing the command leaves its connection open; only Close changes the state.
        Assert.That(Con.State, [Is].EqualTo(ConnectionState.Open))
        Con.Close()
        Assert.That(Con.State, [Is].EqualTo(ConnectionState.Closed))
    End Sub

    <Test>
    Public Sub TheServicesFeedbackOnABadFieldComesBackAsTheCommandsError()
        Dim Con As New LsAgConnection("URL=" & mUrl & ";USERNAME=ANNA;PASSWORD=secret1;LANGUAGE=ENGLISH")
        Con.Open()
        Dim Cmd = Con.CreateCommand()
        Cmd.CommandText = "SET QUERYMODE DETAIL_REPORT" & vbCrLf & "SELECT [Vision.SA_CUSTOMER.NO_SUCH_FIELD] FROM [Vision.SA_CUSTOMER]"
        Dim Failure = Assert.Throws(Of Exception)(Sub() Cmd.ExecuteReader())
        ' The error's message carries the service's own feedback, which names the unknown field.
        Assert.That(Failure.Message, Does.Contain("NO_SUCH_FIELD"))
        Con.Close()
    End Sub

    <Test>
    Public Sub AnOpenThatFailsOnAnotherServiceLeavesAnOpenConnectionOpen()
        Dim Con As New LsAgConnection("URL=" & mUrl & ";USERNAME=ANNA;PASSWORD=secret1;LANGUAGE=ENGLISH")
        Con.Open()
        ' Port 9 on loopback serves nothing, so this second connection's Open fails, and the first
        ' connection must not be affected by that failure.
        Dim Other As New LsAgConnection("URL=http://127.0.0.1:9/Alrivik.asmx;USERNAME=ANNA;PASSWORD=secret1;LANGUAGE=ENGLISH")
        Assert.Throws(Of InvalidOperationException)(Sub() Other.Open())
        Assert.That(Con.State, [Is].EqualTo(ConnectionState.Open))
        Con.Close()
    End Sub

    <Test>
    Public Sub AWrongPasswordIsRefusedAtOpen()
        Dim Con As New LsAgConnection("URL=" & mUrl & ";USERNAME=ANNA;PASSWORD=wrong;LANGUAGE=ENGLISH")
        ' A wrong password fails at Open with the same exception type as an unreachable service.
        Assert.Throws(Of InvalidOperationException)(Sub() Con.Open())
    End Sub

End Class
