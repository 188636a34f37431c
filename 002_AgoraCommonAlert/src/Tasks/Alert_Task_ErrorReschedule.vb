' Holds a reschedule-on-error step of an alert task: minute, hour and day amounts, a RestartOn
' number and an ExitTask flag. Both constructors pass the same name key, icon and
' ProcessTypes.Is_RescheduleError to the base class. The second constructor also fills all five
' fields, taking them in the order minutes, hours, days, exit flag, restart. AppendProcessScript
' and DecodeProcessScript convert the fields to and from key=value lines, while Description and
' BuildProcessDetails show only the translated name and none of the values.
Option Explicit On 


Namespace Tasks

Public Class Alert_Task_ErrorReschedule
    Inherits Alert_Task_Process
    Private mvarReschedMin As Integer
    Private mvarReschedHour As Integer
    Private mvarReschedDay As Integer
    Private mvarRestartOn As Integer
    Private mvarExitTask As Boolean
    ''' <summary>
    ''' Number of minutes defined in reschedule
    ''' </summary>
    Public Property RescheduleMinute() As Integer
        Get
            Return mvarReschedMin
        End Get
        Set(ByVal Value As Integer)
            mvarReschedMin = Value
        End Set
    End Property
    ''' <summary>
    ''' Number of Hours defined in reschedule
    ''' </summary>
    Public Property RescheduleHour() As Integer
        Get
            Return mvarReschedHour
        End Get
        Set(ByVal Value As Integer)
            mvarReschedHour = Value
        End Set
    End Property
    ''' <summary>
    ''' Number of days defined in reschedule
    ''' </summary>
    Public Property RescheduleDay() As Integer
        Get
            Return mvarReschedDay
        End Get
        Set(ByVal Value As Integer)
            mvarReschedDay = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored and round-tripped as a plain integer; no range is enforced here.
    ''' </summary>
    Public Property RestartOn() As Integer
        Get
            Return mvarRestartOn
        End Get
        Set(ByVal Value As Integer)
            mvarRestartOn = Value
        End Set
    End Property
    Public Property ExitTask() As Boolean
        Get
            Return mvarExitTask
        End Get
        Set(ByVal Value As Boolean)
            mvarExitTask = Value
        End Set
    End Property

    Sub New()
        MyBase.New("@RESCHED_ON_ERR", "Images/ErrorReschedule.gif", ProcessTypes.Is_RescheduleError)
    End Sub
    Sub New(ByVal ReschedMins As Integer, ByVal ReschedHours As Integer, ByVal ReschedDays As Integer, ByVal ExitTask As Boolean, ByVal RestartOn As Integer)
        MyBase.New("@RESCHED_ON_ERR", "Images/ErrorReschedule.gif", ProcessTypes.Is_RescheduleError)
        mvarExitTask = ExitTask
        mvarReschedDay = ReschedDays
        mvarReschedMin = ReschedMins
        mvarReschedHour = ReschedHours
        mvarRestartOn = RestartOn
    End Sub
    ''' <summary>
    ''' Prints ExitTask as True or False, unlike the 1 or 0 used in the script.
    ''' </summary>
    Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        CurrentBuffer = CurrentBuffer & "Reschedule Minute: " & RescheduleMinute & vbCrLf
        CurrentBuffer = CurrentBuffer & "Reschedule Hour  : " & RescheduleHour & vbCrLf
        CurrentBuffer = CurrentBuffer & "Reschedule Day   : " & RescheduleDay & vbCrLf
        CurrentBuffer = CurrentBuffer & "Exit Task: " & ExitTask & vbCrLf
        CurrentBuffer = CurrentBuffer & "Restart On: " & RestartOn & vbCrLf
        MyBase.AppendProcessDebugScript(CurrentBuffer)
    End Sub
    ''' <summary>
    ''' Example: minutes 30, hours 1, days 0, ExitTask True and RestartOn 2 append RESCH_MIN=30,
    ''' RESCH_HOUR=1, RESCH_DAY=0, EXIT_TASK=1 and RESTART_ON=2, each ending in CR LF, before the
    ''' base class lines.
    ''' </summary>
    Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        CurrentBuffer = CurrentBuffer & "RESCH_MIN=" & RescheduleMinute & vbCrLf
        CurrentBuffer = CurrentBuffer & "RESCH_HOUR=" & RescheduleHour & vbCrLf
        CurrentBuffer = CurrentBuffer & "RESCH_DAY=" & RescheduleDay & vbCrLf
        ' The flag is written as 1 or 0 rather than True or False, so DecodeProcessScript can
        ' compare it with the string 1. Without Option Strict, the Object returned by IIf
        ' concatenates as its string.
        CurrentBuffer += "EXIT_TASK=" & IIf(ExitTask = True, "1", "0") & vbCrLf
        CurrentBuffer = CurrentBuffer & "RESTART_ON=" & RestartOn & vbCrLf
        MyBase.AppendProcessScript(CurrentBuffer)
    End Sub
    Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        MyBase.DecodeProcessScript(Code, Value)
        Select Case Code
            ' CInt rounds fractional text to the nearest even integer, so 2.5 becomes 2, and it
            ' throws InvalidCastException on text that is not numeric.
            Case "RESCH_MIN" : RescheduleMinute = CInt(Value)
            Case "RESCH_HOUR" : RescheduleHour = CInt(Value)
            Case "RESCH_DAY" : RescheduleDay = CInt(Value)
            ' Any value other than exactly 1, including an empty one, reads as False.
            Case "EXIT_TASK" : ExitTask = (Value = "1")
            Case "RESTART_ON" : RestartOn = CInt(Value)
        End Select
    End Sub
    Public Overrides ReadOnly Property Description() As String
        Get
            Return "<Font color=" & ConvertColorToColorCode(System.Drawing.Color.Blue) & ">" & Common.oGlobLang.TransMes(Name) & "</Font>"
        End Get
    End Property

    Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
        AppendProcessCounter(ProcessCounter)
        Details = Details & "<Font color = " & ConvertColorToColorCode(System.Drawing.Color.Red) & ">" & Common.oGlobLang.TransMes("@RESCHED_ON_ERR") & "</Font><br>"
        Details = Details & "<Br>"
        ProcessCounter = ProcessCounter & "<Br>"
    End Sub

    Public Overrides ReadOnly Property UnformatedDescription() As String
        Get
            Return Common.oGlobLang.TransMes(Name)
        End Get
    End Property

End Class
End Namespace
