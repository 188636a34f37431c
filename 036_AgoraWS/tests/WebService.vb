Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' A copy of the web service folder (web.config, Global.asax, the .asmx files and bin/) in a temp
''' folder, served by WebHost on 127.0.0.1 until Dispose, as a web server runs it: without a
''' display. Post sends one SOAP 1.1 request and returns the answer's Body element.
''' </summary>
Friend NotInheritable Class WebService
    Implements IDisposable

    Private ReadOnly mProcess As Process
    Private ReadOnly mRoot As String
    Private ReadOnly mPort As Integer

    Friend Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' Behind, where given, is a module of this test assembly that the copy's web.config loads
    ''' (with this assembly in its bin/); the copy also holds the pages under the upper-case names
    ''' that the gateway asks for, as a Windows server finds them in any case.
    ''' </summary>
    Friend Sub New(ByVal Behind As Type)
        Dim Tests = TestContext.CurrentContext.TestDirectory
        ' The web service's folder, from this part's tests or from a client part's tests (NNN_Part/tests/bin/Debug).
        Dim Source = Path.GetFullPath(Path.Combine(Tests, "..", "..", "..", "..", "036_AgoraWS", "src"))
        mRoot = Path.Combine(Path.GetTempPath(), "agora_ws_test_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(mRoot, "bin"))
        For Each Name In {"web.config", "Global.asax", "Alrivik.asmx", "Admin.asmx"}
            File.Copy(Path.Combine(Source, Name), Path.Combine(mRoot, Name))
        Next
        For Each Name In Directory.GetFiles(Path.Combine(Source, "bin"))
            File.Copy(Name, Path.Combine(mRoot, "bin", Path.GetFileName(Name)))
        Next
        If Behind IsNot Nothing Then
            For Each Name In {"Alrivik.asmx", "Admin.asmx"}
                File.Copy(Path.Combine(Source, Name), Path.Combine(mRoot, Name.ToUpper()))
            Next
            File.Copy(Behind.Assembly.Location, Path.Combine(mRoot, "bin", Path.GetFileName(Behind.Assembly.Location)))
            Dim Config = Path.Combine(mRoot, "web.config")
            File.WriteAllText(Config, File.ReadAllText(Config).Replace("</system.web>",
                "<httpModules><add name=""" & Behind.Name & """ type=""" & Behind.FullName & ", " & Behind.Assembly.GetName().Name & """ /></httpModules></system.web>"))
        End If

        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        mPort = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()

        Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(Tests, "WebHost.exe") & """ --address 127.0.0.1 --port " & mPort & " --root """ & mRoot & """")
        Start.UseShellExecute = False
        Start.RedirectStandardOutput = True
        Start.RedirectStandardError = True
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Start.EnvironmentVariables.Remove("DISPLAY")
        mProcess = Process.Start(Start)
        mProcess.BeginOutputReadLine()
        mProcess.BeginErrorReadLine()
        For Attempt = 1 To 100
            Try
                Using Client As New TcpClient("127.0.0.1", mPort)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Throw New InvalidOperationException("The web host did not start on port " & mPort)
    End Sub

    ''' <summary>The address that a client's session URL names.</summary>
    Friend ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & mPort
        End Get
    End Property

    ''' <summary>What the module given to New wrote when it failed.</summary>
    Friend ReadOnly Property GateLog As String
        Get
            Dim Log = Path.Combine(mRoot, "gate.log")
            Return If(File.Exists(Log), File.ReadAllText(Log), "")
        End Get
    End Property

    ''' <summary>
    ''' Posts Method with the given parameter elements to Page; a SOAP fault comes back as the
    ''' Body too (HTTP 500).
    ''' </summary>
    Friend Function Post(ByVal Page As String, ByVal Ns As String, ByVal Method As String, ByVal Parameters As String) As XmlElement
        Dim Envelope = "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
            "<" & Method & " xmlns=""" & Ns & """>" & Parameters & "</" & Method & "></soap:Body></soap:Envelope>"
        Dim Request = CType(WebRequest.Create("http://127.0.0.1:" & mPort & "/" & Page), HttpWebRequest)
        Request.Method = "POST"
        Request.ContentType = "text/xml; charset=utf-8"
        Request.Headers.Add("SOAPAction", """" & Ns & "/" & Method & """")
        Request.Timeout = 120000
        Dim Body = Text.Encoding.UTF8.GetBytes(Envelope)
        Using Stream = Request.GetRequestStream()
            Stream.Write(Body, 0, Body.Length)
        End Using
        Dim Response As WebResponse
        Try
            Response = Request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            Response = ex.Response
        End Try
        Dim Answer As New XmlDocument
        Using Response
            Answer.Load(Response.GetResponseStream())
        End Using
        Dim Names As New XmlNamespaceManager(Answer.NameTable)
        Names.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
        Return CType(Answer.SelectSingleNode("/soap:Envelope/soap:Body", Names), XmlElement)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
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
End Class
