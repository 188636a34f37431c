''' <summary>
''' Database is 0 and File is 1, from declaration order.
''' </summary>
Public Enum RequestTypes
    [Database]
    [File]
    [Schedule]
    [RequestData]
    [Alert]
    [RequestQuery]
End Enum

Public Structure RequestEntry
    Dim [Code] As String
    Dim [Value] As String
End Structure

''' <summary>
''' What the alert classes share: the engine's library and translation, HTML colours, the safe
''' (one-line) form of text, and sending requests to the Alert server.
''' </summary>
Public Module Common

    Private mEngine As Agora.Engine.csEnginePublic

    Private ReadOnly Property Engine() As Agora.Engine.csEnginePublic
        Get
            If mEngine Is Nothing Then mEngine = New Agora.Engine.csEnginePublic
            Return mEngine
        End Get
    End Property

    Public ReadOnly Property oLibrary() As Agora.Engine.csLibrary
        Get
            Return Engine.Library
        End Get
    End Property

    Public ReadOnly Property oGlobLang() As Agora.Engine.csLanguage
        Get
            Return Engine.Language
        End Get
    End Property

    ''' <summary>
    ''' A script reader/writer of its own, joined to an engine: the engine's csScript reads typed
    ''' numbers (":5=", ":6=") only when it has one, and only the engine joins it.
    ''' </summary>
    Public Function NewScript() As Agora.Engine.csScript
        Return New Agora.Engine.csEnginePublic().Script
    End Function

    ''' <summary>
    ''' The HTML form of a colour, e.g. "#0000FF" for blue.
    ''' </summary>
    Public Function ConvertColorToColorCode(ByVal Colour As System.Drawing.Color) As String
        Return "#" & Colour.R.ToString("X2") & Colour.G.ToString("X2") & Colour.B.ToString("X2")
    End Function

    ''' <summary>
    ''' Puts text on one line, so that it can stand as one value inside a script: "%", CR and LF
    ''' become "%25", "%0D" and "%0A". Convert_SafeToText reverses it.
    ''' </summary>
    Public Function Convert_TextToSafe(ByVal Text As String) As String
        If Text Is Nothing Then Return ""
        Return Text.Replace("%", "%25").Replace(vbCr, "%0D").Replace(vbLf, "%0A")
    End Function

    Public Function Convert_SafeToText(ByVal Text As String) As String
        If Text Is Nothing Then Return ""
        Return Text.Replace("%0A", vbLf).Replace("%0D", vbCr).Replace("%25", "%")
    End Function

    ''' <summary>
    ''' Sends the request to the Alert server named in it and returns the reply, or "ERROR" when
    ''' the server cannot be reached.
    ''' </summary>
    Public Function SendRequest(ByVal Request As AlertRequest) As String
        Try
            Return Request.Send()
        Catch ex As Exception
            Return "ERROR"
        End Try
    End Function

    ''' <summary>
    ''' True when an Alert server answers on that computer and port.
    ''' </summary>
    Public Function TestConnection(ByVal Server As String, ByVal Port As Integer) As Boolean
        Try
            Using client As New System.Net.Sockets.TcpClient()
                client.Connect(Server, Port)
                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A task from its send buffer (as the Alert server returns it for "Request Task Details"), or
    ''' Nothing when the buffer holds none.
    ''' </summary>
    Public Function FromBuffer(ByVal Buffer As String) As Tasks.Alert_Task
        If Buffer Is Nothing OrElse Buffer.Trim = "" Then Return Nothing
        Try
            Dim task As New Tasks.Alert_Task
            task.Set_SentBuffer(Buffer)
            Return task
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
