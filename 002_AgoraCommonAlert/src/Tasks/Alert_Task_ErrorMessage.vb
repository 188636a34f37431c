' Holds an error-message step of an alert task: a recipient string and a numeric error type, set
' alongside the name key, icon path and ProcessTypes.Is_ErrorMessage passed to the base class. The
' two values go out as NET_MESSAGE_TO and ErrorType lines ahead of the base class script.
' DecodeProcessScript reads them back after the base class has seen each code. Description appends
' the recipient to the translated name, while BuildProcessDetails shows only the heading.
Option Strict On
Option Explicit On 


Namespace Tasks

Public Class Alert_Task_ErrorMessage
    Inherits Alert_Task_Process
    Dim mvarSendTo As String
    Dim mvarErrType As Long
    ''' <summary>
    ''' Type of Error
    ''' </summary>
    Public Property errType() As Long
        Get
            Return mvarErrType
        End Get
        Set(ByVal Value As Long)
            mvarErrType = Value
        End Set
    End Property
    ''' <summary>
    ''' Recipient of the message
    ''' </summary>
    Public Property SendTo() As String
        Get
            Return mvarSendTo
        End Get
        Set(ByVal Value As String)
            mvarSendTo = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New("@ERROR_MSG", "Images/NetMessage.gif", ProcessTypes.Is_ErrorMessage)
    End Sub
    Sub New(ByVal SendTo As String, ByVal errorType As Long)
        MyBase.New("@ERROR_MSG", "Images/NetMessage.gif", ProcessTypes.Is_ErrorMessage)
        mvarErrType = errorType
        mvarSendTo = SendTo
    End Sub
    ''' <summary>
    ''' Writes a readable dump whose labels differ from the script keys, followed by the base class
    ''' lines.
    ''' </summary>
    Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        CurrentBuffer = CurrentBuffer & "Send To : " & SendTo & vbCrLf
        CurrentBuffer = CurrentBuffer & "ErrorType : " & errType & vbCrLf
        MyBase.AppendProcessDebugScript(CurrentBuffer)
    End Sub
    Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        CurrentBuffer = CurrentBuffer & "NET_MESSAGE_TO=" & SendTo & vbCrLf
        CurrentBuffer = CurrentBuffer & "ErrorType=" & errType & vbCrLf
        MyBase.AppendProcessScript(CurrentBuffer)
    End Sub
    Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        MyBase.DecodeProcessScript(Code, Value)
        Select Case Code
            Case "NET_MESSAGE_TO" : SendTo = Value
            ' The stored value is parsed as a 32-bit integer and then widened to Long. An error
            ' type above the Int32 range makes Convert.ToInt32 throw OverflowException on reading,
            ' and a non-numeric value throws FormatException.
            Case "ErrorType" : errType = Convert.ToInt32(Value)
        End Select
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "<Font color=" & ConvertColorToColorCode(System.Drawing.Color.Blue) & ">" & Common.oGlobLang.TransMes(Name) & "</Font> - " & SendTo
        End Get
    End Property

    Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
        AppendProcessCounter(ProcessCounter)
        Details = Details & "<Font color = " & ConvertColorToColorCode(System.Drawing.Color.Red) & ">" & Common.oGlobLang.TransMes("@ERROR_MSG") & "</Font><br>"
        ProcessCounter = ProcessCounter & "<br>"
        Details = Details & "<br>"
    End Sub

    Public Overrides ReadOnly Property UnformatedDescription() As String
        Get
            Return Common.oGlobLang.TransMes(Name) & " - " & SendTo
        End Get
    End Property
End Class
End Namespace
