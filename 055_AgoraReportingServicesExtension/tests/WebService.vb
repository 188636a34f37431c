Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The web service 036 (its src folder: markup, web.config, bin/) served by WebHost on a free
''' port of 127.0.0.1 until Dispose, as its README start command serves it.
''' </summary>
Friend NotInheritable Class WebService
    Implements IDisposable

    ''' <summary>
    ''' Host process started by the constructor and stopped only by Dispose.
    ''' </summary>
    Private ReadOnly mProcess As Process
    Friend ReadOnly Url As String

    Friend Sub New()
        Dim Tests = TestContext.CurrentContext.TestDirectory
        ' Climbs four folders above the test output directory and enters the service's src folder,
        ' which WebHost is given as its root.
        Dim Root = Path.GetFullPath(Path.Combine(Tests, "..", "..", "..", "..", "036_AgoraWS", "src"))
        ' Port 0 lets the system pick a free port. The listener stops at once, so the port is only
        ' free, not reserved, when WebHost binds it.
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
        Url = "http://127.0.0.1:" & Port & "/Alrivik.asmx"

        Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(Tests, "WebHost.exe") & """ --address 127.0.0.1 --port " & Port & " --root """ & Root & """")
        Start.UseShellExecute = False
        Start.RedirectStandardOutput = True
        Start.RedirectStandardError = True
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Start.EnvironmentVariables.Remove("DISPLAY")
        mProcess = Process.Start(Start)
        ' Both redirected streams are drained asynchronously so that a full pipe cannot stall the
        ' host.
        mProcess.BeginOutputReadLine()
        mProcess.BeginErrorReadLine()
        ' Up to 100 tries 200 ms apart gives the host about 20 seconds to accept a connection.
        For Attempt = 1 To 100
            Try
                Using Client As New TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Throw New InvalidOperationException("The web host did not start on port " & Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Kill throws InvalidOperationException if the host exits after the HasExited check,
            ' and the catch below absorbs it.
            If Not mProcess.HasExited Then mProcess.Kill()
            mProcess.WaitForExit(10000)
        Catch ex As InvalidOperationException
        End Try
    End Sub
End Class
