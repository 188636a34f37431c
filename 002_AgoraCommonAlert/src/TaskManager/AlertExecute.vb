' Asks a remote service to execute a task. It sends a database-type AlertRequest carrying the task
' id under "Execute Me" to the configured computer and port through Common.SendRequest. Any reply
' other than the exact string "ERROR", including an empty one, counts as success.
Imports Agora.Engine

Namespace TaskManager
Public Class AlertExecute
    Private _id As Long
    Private _computer As String
    ''' <summary>
    ''' Used when Port is never set. CInt in Execute throws OverflowException for a value outside
    ''' the Int32 range.
    ''' </summary>
    Private _port As Long = AlertRequest.DEFAULT_PORT

    WriteOnly Property ID() As Long
        Set(ByVal value As Long)
            _id = value
        End Set
    End Property

    WriteOnly Property Computer() As String
        Set(ByVal value As String)
            _computer = value
        End Set
    End Property

    WriteOnly Property Port() As Long
        Set(ByVal value As Long)
            _port = value
        End Set

    End Property

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Also stores id in _id, so a later call to the parameterless Execute sends the same task.
    ''' </summary>
    Public Function Execute(ByVal id As Long) As Boolean
        Dim sL As String
        Dim sT As String
        Dim oLP As Agora.Engine.csParms = New Agora.Engine.csParms()
        Dim oLS As Agora.Engine.csSetup = New Agora.Engine.csSetup()
        _id = id
        Dim oAR As AlertRequest = New AlertRequest(RequestTypes.Database)
        oAR.ComputerName = _computer
        oAR.Port = CInt(_port)
        sL = ""
        sT = ""
        oAR.Add("Execute Me", id.ToString)
        Dim res As String = Common.SendRequest(oAR)
        If res = "ERROR" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Sends whatever ID was last set, or 0 when neither the ID property nor Execute(id) has been
    ''' used.
    ''' </summary>
    Public Function Execute() As Boolean
        Dim sL As String
        Dim sT As String
        Dim oLP As Agora.Engine.csParms = New Agora.Engine.csParms()
        Dim oLS As Agora.Engine.csSetup = New Agora.Engine.csSetup()
        Dim oAR As AlertRequest = New AlertRequest(RequestTypes.Database)

        oAR.ComputerName = _computer
        oAR.Port = CInt(_port)
        sL = ""
        sT = ""
        oAR.Add("Execute Me", _id.ToString)
        Dim res As String = Common.SendRequest(oAR)
        If res = "ERROR" Then Return False
        Return True
       
    End Function


End Class
End Namespace
