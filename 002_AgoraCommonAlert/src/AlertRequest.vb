Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' One request to the Alert server: its type and ordered Code/Value entries. Send writes them as a
''' script (RequestType first, each value in its safe one-line form) to ComputerName:Port over TCP,
''' closes its sending side and reads the reply until the server closes the connection.
''' </summary>
Public Class AlertRequest

    Public Const DEFAULT_PORT As Integer = 6666

    Private mvarType As RequestTypes
    Private mvarEntries As New List(Of RequestEntry)
    Public ComputerName As String
    Public Port As Integer = DEFAULT_PORT

    Public Sub New(ByVal RequestType As RequestTypes)
        mvarType = RequestType
    End Sub

    Public ReadOnly Property RequestType() As RequestTypes
        Get
            Return mvarType
        End Get
    End Property

    Public ReadOnly Property Entries() As List(Of RequestEntry)
        Get
            Return mvarEntries
        End Get
    End Property

    Public Sub Add(ByVal Code As String, ByVal Value As String)
        Dim e As RequestEntry
        e.Code = Code
        e.Value = Value
        mvarEntries.Add(e)
    End Sub

    ''' <summary>
    ''' The request as the server reads it: "RequestType=n", then one "Code=SafeValue" line per
    ''' entry.
    ''' </summary>
    Public Function GetBuffer() As String
        Dim buff As String = ""
        Dim oScript As Agora.Engine.csScript = NewScript()
        oScript.Add(buff, "RequestType", CInt(mvarType))
        For Each e As RequestEntry In mvarEntries
            oScript.Add(buff, e.Code, Convert_TextToSafe(e.Value))
        Next
        Return buff
    End Function

    ''' <summary>
    ''' Reads a request written by GetBuffer back into its type and entries.
    ''' </summary>
    Public Shared Function FromBuffer(ByVal Buffer As String) As AlertRequest
        Dim request As New AlertRequest(RequestTypes.Database)
        Dim oScript As Agora.Engine.csScript = NewScript()
        oScript.Start(Buffer, False)
        Do Until oScript.EOF
            If oScript.Code = "RequestType" Then
                request.mvarType = CType(CInt(oScript.Value), RequestTypes)
            Else
                request.Add(oScript.Code, Convert_SafeToText(CStr(oScript.Value)))
            End If
            oScript.MoveNext()
        Loop
        Return request
    End Function

    Friend Function Send() As String
        Using client As New TcpClient()
            client.Connect(ComputerName, Port)
            client.ReceiveTimeout = 60000
            Dim stream As NetworkStream = client.GetStream()
            Dim data As Byte() = Encoding.UTF8.GetBytes(GetBuffer())
            stream.Write(data, 0, data.Length)
            client.Client.Shutdown(SocketShutdown.Send)
            Using reader As New IO.StreamReader(stream, Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

End Class
