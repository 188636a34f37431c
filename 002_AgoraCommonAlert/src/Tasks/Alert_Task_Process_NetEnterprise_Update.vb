' Defines alert task steps that can be saved to and read back from a line-based "Code=Value"
' script, written as a readable debug dump, and summarised as HTML. The abstract base class
' Alert_Task_Process holds the shared name, image, type code, UID, index and condition list. Each
' derived class (Report Desk update, network message, reschedule) writes its own fields first and
' then calls the base, which appends one UID/Name/State triple per condition. When reading back,
' each derived DecodeProcessScript passes the pair to the base first and then matches its own
' codes. The base only adds a condition once it sees the State line, so each triple must arrive in
' UID, Name, State order. Option Strict Off lets the string values read from the script be
' assigned straight to Integer, Double and Boolean fields by implicit conversion.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Namespace Tasks
    ''' <summary>
    ''' Step that records a Report Desk file update: a category number, a node identifier, a node
    ''' path and a file name, all round-tripped through the script.
    ''' </summary>
    Public Class Alert_Task_NetEnterprise_Update
        Inherits Alert_Task_Process

        ''' <summary>
        ''' Label strings for the four update fields; the saved script uses the shorter codes
        ''' written in AppendProcessScript, not these strings.
        ''' </summary>
        Public Const REPORTDESK_NODEID = "Report Desk Update Node ID"
        Public Const REPORTDESK_NODEPATH = "Report Desk Update Node Path"
        Public Const REPORTDESK_FILENAME = "Report Desk Update Filename"
        Public Const REPORTDESK_CATEGORY = "Report Desk Update Category"

        ''' <summary>
        ''' Set to 100100 by both constructors, then replaced by the constructor argument, the
        ''' property setter or a "Category" script line.
        ''' </summary>
        Private mvarCategory As Integer
        Private mvarNodeID As String
        Private mvarNodePath As String
        Private mvarUpdateFilename As String

        Public Sub New()
            ' The name passed here is a pair of language keys, and Description translates them
            ' separately; the base maps Is_NetEnterpriseUpdate to the type string
            ' "ReportDeskUpdate".
            MyBase.New("@REP_DSK_TITLE @FILE_UPDATE", "Images/RDSave.gif", ProcessTypes.Is_NetEnterpriseUpdate)
            mvarCategory = 100100

        End Sub
        Public Sub New(ByVal Category As Integer, ByVal NodeID As String, ByVal NodePath As String, ByVal Filename As String)
            MyBase.New("@REP_DSK_TITLE @FILE_UPDATE", "Images/RDSave.gif", ProcessTypes.Is_NetEnterpriseUpdate)
            mvarCategory = 100100
            mvarCategory = Category
            mvarNodeID = NodeID
            mvarNodePath = NodePath
            mvarUpdateFilename = Filename

        End Sub
        Public Property Category() As Integer
            Get

                Category = mvarCategory

            End Get
            Set(ByVal Value As Integer)

                mvarCategory = Value

            End Set
        End Property
        Public Property NodeID() As String
            Get

                NodeID = mvarNodeID

            End Get
            Set(ByVal Value As String)

                mvarNodeID = Value

            End Set
        End Property
        Public Property NodePath() As String
            Get

                NodePath = mvarNodePath

            End Get
            Set(ByVal Value As String)

                mvarNodePath = Value

            End Set
        End Property
        Public Property UpdateFilename() As String
            Get

                UpdateFilename = mvarUpdateFilename

            End Get
            Set(ByVal Value As String)

                mvarUpdateFilename = Value

            End Set
        End Property
        ''' <summary>
        ''' Human-readable dump: the four fields padded to line up, followed by the base's condition
        ''' count and per-condition lines.
        ''' </summary>
        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)

            CurrentBuffer = CurrentBuffer & "Category : " & mvarCategory & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodeID   : " & mvarNodeID & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodePath : " & mvarNodePath & vbCrLf
            CurrentBuffer = CurrentBuffer & "Filename : " & mvarUpdateFilename & vbCrLf

            MyBase.AppendProcessDebugScript(CurrentBuffer)

        End Sub
        ''' <summary>
        ''' Writes own fields before the base condition triples; values go in as-is after "=", so
        ''' the reading side has to split each line at the first "=" to recover them.
        ''' </summary>
        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)

            CurrentBuffer = CurrentBuffer & "Category=" & mvarCategory & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodeID=" & mvarNodeID & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodePath=" & mvarNodePath & vbCrLf
            CurrentBuffer = CurrentBuffer & "UpdateFilename=" & mvarUpdateFilename & vbCrLf
            MyBase.AppendProcessScript(CurrentBuffer)

        End Sub
        ''' <summary>
        ''' The base sees every pair first, so the condition codes are handled whatever this class
        ''' does; codes neither class knows are ignored. A non-numeric "Category" value fails the
        ''' implicit string-to-Integer conversion and throws.
        ''' </summary>
        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)

            Select Case Code
                Case "Category"
                    mvarCategory = Value
                Case "NodeID"
                    mvarNodeID = Value
                Case "NodePath"
                    mvarNodePath = Value
                Case "UpdateFilename"
                    mvarUpdateFilename = Value
            End Select

        End Sub
        ''' <summary>
        ''' Blue HTML title made of the two translated language keys, joined by a space.
        ''' </summary>
        Public Overrides ReadOnly Property Description() As String
            Get

                Return "<Font color=" & ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes("@REP_DSK_TITLE") & " " & oGlobLang.TransMes("@FILE_UPDATE") & "</Font>"

            End Get
        End Property
        ''' <summary>
        ''' Adds two line breaks to both ProcessCounter and Details: the header's own break and the
        ''' extra one. This matches the base default, so the counter column and the details column
        ''' stay row-aligned when several processes are laid out side by side.
        ''' </summary>
        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)

            AppendProcessCounter(ProcessCounter)
            Details &= "<Font color = " & ConvertColorToColorCode(Color.Red) & ">" & oGlobLang.TransMes("@REP_DSK_TITLE") & " " & oGlobLang.TransMes("@FILE_UPDATE") & "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"
            Details = Details & "<br>"

        End Sub
        ''' <summary>
        ''' Same translated text as Description, without the font markup.
        ''' </summary>
        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                Return oGlobLang.TransMes("@REP_DSK_TITLE") & " " & oGlobLang.TransMes("@FILE_UPDATE")
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Step that sends a workstation message; the base maps Is_Workstation to the type string
    ''' "NetMessage".
    ''' </summary>
    Public Class Alert_Task_NetMessage
        Inherits Alert_Task_Process

        Private mvarSendTo As String
        Private mvarMessage As String

        Public Property Message() As String
            Get
                Message = mvarMessage
            End Get
            Set(ByVal Value As String)
                mvarMessage = Value
            End Set
        End Property
        Public Property SendTo() As String
            Get
                SendTo = mvarSendTo
            End Get
            Set(ByVal Value As String)
                mvarSendTo = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New("@WORK_STAT_MSG", "Images/NetMessage.gif", ProcessTypes.Is_Workstation)
        End Sub
        ''' <summary>
        ''' Argument order is recipient first, then message text.
        ''' </summary>
        Public Sub New(ByVal SendTo As String, ByVal Message As String)
            MyBase.New("@WORK_STAT_MSG", "Images/NetMessage.gif", ProcessTypes.Is_Workstation)
            mvarMessage = Message
            mvarSendTo = SendTo
        End Sub
        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            CurrentBuffer = CurrentBuffer & "Send To : " & SendTo & vbCrLf
            CurrentBuffer = CurrentBuffer & "Message : " & Message & vbCrLf

            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub

        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            ' Script codes for this step are NET_MESSAGE_TO and NET_MESSAGE, read back by
            ' DecodeProcessScript below.
            CurrentBuffer = CurrentBuffer & "NET_MESSAGE_TO=" & SendTo & vbCrLf
            CurrentBuffer = CurrentBuffer & "NET_MESSAGE=" & Message & vbCrLf
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub

        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)

            ' Assigns through the public properties, so decoding goes through the same setters
            ' that callers use.
            Select Case Code
                Case "NET_MESSAGE_TO"
                    SendTo = Value

                Case "NET_MESSAGE"
                    Message = Value
            End Select
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                ' Name holds the language key given to the base constructor, so TransMes(Name)
                ' yields the localised title; the recipient follows outside the coloured span.
                Return "<Font color=" & ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes(Name) & "</Font> - " + SendTo
            End Get
        End Property

        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)

            AppendProcessCounter(ProcessCounter)
            ' Like the other steps, both outputs gain two breaks here, keeping the counter and
            ' details columns aligned.
            Details &= "<Font color = " & ConvertColorToColorCode(Color.Red) & ">" & oGlobLang.TransMes("@WORK_STAT_MSG") & "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"

            Details = Details & "<br>"
        End Sub


        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                Return oGlobLang.TransMes(Name) + " - " + SendTo
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Shared base for every alert task step: identity, display image, script type string, position
    ''' index and the conditions attached to the step.
    ''' </summary>
    Public MustInherit Class Alert_Task_Process

        ''' <summary>
        ''' The constructor maps each member to a fixed type string, for example Is_Cache to "CACHE"
        ''' and Is_ETL to "F9 ETL".
        ''' </summary>
        Enum ProcessTypes
            Is_Excel = 1
            Is_Command_Line = 2
            Is_Email = 3
            Is_Function = 4
            Is_ExitTask = 5
            Is_Reschedule = 6
            Is_Delay = 7
            Is_Workstation = 8
            Is_RescheduleError = 9
            Is_Executive = 10
            Is_ETL = 11
            Is_Word = 12
            Is_Budget = 13
            Is_ErrorMessage = 14
            Is_Cache = 15
            Is_NetEnterpriseSave = 16
            Is_NetEnterpriseUpdate = 17
            Is_NetEnterprisePublish = 18
            Is_SYTAREL = 19

        End Enum
        ''' <summary>
        ''' Derived only from ProcType in the constructor; a ProcessTypes value outside the listed
        ''' members leaves it Nothing.
        ''' </summary>
        Private mvarType As String
        Private mvarImageName As String
        Private mvarName As String
        ''' <summary>
        ''' Filled from oLibrary.UniqueIDDouble at construction; the public setter lets a loader
        ''' replace it with a stored value.
        ''' </summary>
        Private mvarUID As Double
        ''' <summary>
        ''' Shown to the user as "Process n" by AppendProcessCounter; no code here sets it, so it
        ''' stays 0 until a caller assigns it.
        ''' </summary>
        Private mvarIndex As Integer

        Private mvarProcType As ProcessTypes

        Private mvarConditions As Alert_Task_Conditions

        'Temp... used between load from disk and global GetProcessSQL
        ' All done in one function... no concourrent access!
        Private mvarTempUID As Double
        Private mvarTempName As String
        Private mvarTempState As Integer

        ''' <summary>
        ''' Every derived constructor chains here, so each step gets a type string, an empty
        ''' condition list and a fresh UID before its own fields are set.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal ImageName As String, ByVal Type As ProcessTypes)


            mvarName = Name
            mvarImageName = ImageName
            mvarProcType = Type

            Select Case mvarProcType
                Case ProcessTypes.Is_Command_Line
                    mvarType = "CommandLine"
                Case ProcessTypes.Is_Delay
                    mvarType = "DELAY"
                Case ProcessTypes.Is_Email
                    mvarType = "EMail"
                Case ProcessTypes.Is_RescheduleError
                    mvarType = "ErrorReschedule"
                Case ProcessTypes.Is_Excel
                    mvarType = "ExcelWorkBook"
                Case ProcessTypes.Is_Function
                    mvarType = "AlertFunction"
                Case ProcessTypes.Is_Workstation
                    mvarType = "NetMessage"
                Case ProcessTypes.Is_Reschedule
                    mvarType = "RESCHEDULE"
                Case ProcessTypes.Is_ExitTask
                    mvarType = "ExitTask"
                Case ProcessTypes.Is_Executive
                    mvarType = "AgoraWorkbook"
                Case ProcessTypes.Is_ETL
                    mvarType = "F9 ETL"
                Case ProcessTypes.Is_Word
                    mvarType = "WordWorkBook"
                Case ProcessTypes.Is_Budget
                    mvarType = "Budget"
                Case ProcessTypes.Is_ErrorMessage
                    mvarType = "ErrorMessage"
                Case ProcessTypes.Is_Cache
                    mvarType = "CACHE"
                Case ProcessTypes.Is_NetEnterpriseSave
                    mvarType = "ReportDeskSave"
                Case ProcessTypes.Is_NetEnterpriseUpdate
                    mvarType = "ReportDeskUpdate"
                Case ProcessTypes.Is_NetEnterprisePublish
                    mvarType = "ReportDeskPublish"
                Case ProcessTypes.Is_SYTAREL
                    mvarType = "SYTAREL"
            End Select

            ' Created here so the script and debug loops can read Count without a null check,
            ' unless a caller later assigns Nothing through ProcessConditions.
            mvarConditions = New Alert_Task_Conditions()
            mvarUID = oLibrary.UniqueIDDouble
        End Sub

        Public ReadOnly Property Type() As String
            Get
                Type = mvarType
            End Get
        End Property

        Public ReadOnly Property ProcType() As ProcessTypes
            Get
                ProcType = mvarProcType
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Name = mvarName
            End Get
        End Property

        Public Property Index() As Integer
            Get
                Index = mvarIndex
            End Get
            Set(ByVal Value As Integer)
                mvarIndex = Value
            End Set
        End Property
        Public Property UID() As Double
            Get
                UID = mvarUID
            End Get
            Set(ByVal Value As Double)
                mvarUID = Value
            End Set
        End Property


        Public ReadOnly Property Imagename() As String
            Get

                Imagename = mvarImageName

            End Get
        End Property

        ''' <summary>
        ''' Fallback text for any derived class that does not override the descriptions; all three
        ''' shown subclasses override both.
        ''' </summary>
        Public Overridable ReadOnly Property Description() As String
            Get
                Return "Empty Process"
            End Get
        End Property
        Public Overridable ReadOnly Property UnformatedDescription() As String
            Get
                Return "Empty Process"
            End Get
        End Property

        ''' <summary>
        ''' Default details output: the counter gets its header break plus one more, and Details
        ''' gets two breaks, so both columns grow by two lines.
        ''' </summary>
        Public Overridable Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)

            AppendProcessCounter(ProcessCounter)

            Details &= "No Process Data<br><br>"
            ProcessCounter = ProcessCounter & "<br>"

        End Sub

        ''' <summary>
        ''' With Index = 3 this appends a blue "&amp;nbsp;Process 3" span followed by one line
        ''' break.
        ''' </summary>
        Protected Sub AppendProcessCounter(ByRef ProcessCounter As String)
            ProcessCounter = ProcessCounter & "<Font Color = " & ConvertColorToColorCode(Color.Blue) & ">&nbsp;Process " & Index & "</Font><br>"

        End Sub

        Public Property ProcessConditions() As Alert_Task_Conditions
            Get
                ProcessConditions = mvarConditions
            End Get
            Set(ByVal Value As Alert_Task_Conditions)
                mvarConditions = Value
            End Set
        End Property

        ''' <summary>
        ''' Conditions are read with 1-based indexes from 1 to Count; two conditions produce six
        ''' lines, and an empty list adds nothing.
        ''' </summary>
        Public Overridable Sub AppendProcessScript(ByRef CurrentBuffer As String)
            Dim i As Integer


            For i = 1 To mvarConditions.Count
                CurrentBuffer = CurrentBuffer & "AlertProcessUniqueID=" & mvarConditions.GetUID(i) & vbCrLf
                CurrentBuffer = CurrentBuffer & "AlertProcessName=" & mvarConditions.GetName(i) & vbCrLf
                CurrentBuffer = CurrentBuffer & "AlertProcessState=" & mvarConditions.GetState(i) & vbCrLf
            Next


        End Sub

        ''' <summary>
        ''' Unlike the script, the debug dump always writes the count line, even when it is 0.
        ''' </summary>
        Public Overridable Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            Dim i As Integer

            CurrentBuffer = CurrentBuffer & "Condition Count: " & mvarConditions.Count & vbCrLf
            For i = 1 To mvarConditions.Count
                CurrentBuffer = CurrentBuffer & "Condition (" & i & ") UID : " & mvarConditions.GetUID(i) & vbCrLf
                CurrentBuffer = CurrentBuffer & "Condition (" & i & ") Name : " & mvarConditions.GetName(i) & vbCrLf
                CurrentBuffer = CurrentBuffer & "Condition (" & i & ") State : " & mvarConditions.GetState(i) & vbCrLf
            Next

        End Sub

        ''' <summary>
        ''' The UID and Name are only buffered; AddNew runs when the State line arrives. The temp
        ''' fields are never cleared, so a State line without its own UID and Name reuses the
        ''' previous condition's values. Values are converted implicitly to Double and Integer.
        ''' </summary>
        Public Overridable Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)

            Select Case Code
                Case "AlertProcessUniqueID"
                    mvarTempUID = Value
                Case "AlertProcessName"
                    mvarTempName = Value
                Case "AlertProcessState"
                    mvarTempState = Value
                    mvarConditions.AddNew(mvarTempName, mvarTempState, mvarTempUID)
            End Select


        End Sub


    End Class

    ''' <summary>
    ''' Step that reschedules the task by a number of minutes, hours and days, with a flag to end
    ''' the task and a restart value.
    ''' </summary>
    Public Class Alert_Task_Reschedule
        Inherits Alert_Task_Process

        Private mvarReschedMin As Integer
        Private mvarReschedHour As Integer
        Private mvarReschedDay As Integer

        ''' <summary>
        ''' Stored and round-tripped as a plain integer; nothing in this class interprets its value.
        ''' </summary>
        Private mvarRestartOn As Integer
        Private mvarExitTask As Boolean

        Public Property RescheduleMinute() As Integer
            Get
                RescheduleMinute = mvarReschedMin
            End Get
            Set(ByVal Value As Integer)
                mvarReschedMin = Value
            End Set
        End Property
        Public Property RescheduleHour() As Integer
            Get
                RescheduleHour = mvarReschedHour
            End Get
            Set(ByVal Value As Integer)
                mvarReschedHour = Value
            End Set
        End Property
        Public Property RescheduleDay() As Integer
            Get
                RescheduleDay = mvarReschedDay
            End Get
            Set(ByVal Value As Integer)
                mvarReschedDay = Value
            End Set
        End Property

        Public Property RestartOn() As Integer
            Get
                RestartOn = mvarRestartOn
            End Get
            Set(ByVal Value As Integer)
                mvarRestartOn = Value
            End Set
        End Property
        Public Property ExitTask() As Boolean
            Get
                ExitTask = mvarExitTask
            End Get
            Set(ByVal Value As Boolean)

                mvarExitTask = Value

            End Set
        End Property
        ''' <summary>
        ''' The parameterless form leaves every offset at 0 and ExitTask at False until script
        ''' decoding or the setters fill them.
        ''' </summary>
        Public Sub New()
            MyBase.New("@RESCHED_TASK", "Images/Reschedule.gif", ProcessTypes.Is_Reschedule)

        End Sub
        Public Sub New(ByVal ReschedMins As Integer, ByVal ReschedHours As Integer, ByVal ReschedDays As Integer, ByVal ExitTask As Boolean, ByVal RestartOn As Integer)
            MyBase.New("@RESCHED_TASK", "Images/Reschedule.gif", ProcessTypes.Is_Reschedule)
            mvarExitTask = ExitTask
            mvarReschedDay = ReschedDays
            mvarReschedMin = ReschedMins
            mvarReschedHour = ReschedHours
            mvarRestartOn = RestartOn

        End Sub
        ''' <summary>
        ''' The debug dump prints ExitTask as True or False, while the saved script uses 1 or 0.
        ''' </summary>
        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)


            CurrentBuffer = CurrentBuffer & "Reschedule Minute: " & RescheduleMinute & vbCrLf
            CurrentBuffer = CurrentBuffer & "Reschedule Hour  : " & RescheduleHour & vbCrLf
            CurrentBuffer = CurrentBuffer & "Reschedule Day   : " & RescheduleDay & vbCrLf
            CurrentBuffer = CurrentBuffer & "Exit Task: " & ExitTask & vbCrLf
            CurrentBuffer = CurrentBuffer & "Restart On: " & RestartOn & vbCrLf

            MyBase.AppendProcessDebugScript(CurrentBuffer)

        End Sub
        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)


            CurrentBuffer = CurrentBuffer & "RESCH_MIN=" & RescheduleMinute & vbCrLf
            CurrentBuffer = CurrentBuffer & "RESCH_HOUR=" & RescheduleHour & vbCrLf
            CurrentBuffer = CurrentBuffer & "RESCH_DAY=" & RescheduleDay & vbCrLf
            ' Written as "1" or "0", because DecodeProcessScript compares against "1" when reading
            ' it back.
            CurrentBuffer += ("EXIT_TASK=" & IIf(ExitTask, "1", "0") & vbCrLf)
            CurrentBuffer = CurrentBuffer & "RESTART_ON=" & RestartOn & vbCrLf
            MyBase.AppendProcessScript(CurrentBuffer)


        End Sub
        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)

            Select Case Code
                Case "RESCH_MIN"
                    ' Implicit string-to-Integer conversion; a non-numeric value throws, for
                    ' example "abc" for RESCH_MIN.
                    RescheduleMinute = Value
                Case "RESCH_HOUR"
                    RescheduleHour = Value
                Case "RESCH_DAY"
                    RescheduleDay = Value
                Case "EXIT_TASK"
                    ' Only the exact string "1" gives True; "0", "true", an empty value or
                    ' anything else reads back as False.
                    ExitTask = (Value = "1")

                Case "RESTART_ON"
                    RestartOn = Value
            End Select

        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "<Font color=" & ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes(Name) & "</Font>"
            End Get
        End Property
        ''' <summary>
        ''' Adds the same two breaks to both columns as the other steps, with the two Details breaks
        ''' written as separate statements.
        ''' </summary>
        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)

            AppendProcessCounter(ProcessCounter)
            Details &= "<Font color = " & ConvertColorToColorCode(Color.Red) & ">" & oGlobLang.TransMes("@RESCHED_TASK") & "</Font><br>"
            Details = Details & "<br>"
            ProcessCounter = ProcessCounter & "<br>"

        End Sub


        ''' <summary>
        ''' Plain translated title, with no font markup and no schedule values.
        ''' </summary>
        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                Return oGlobLang.TransMes(Name)
            End Get
        End Property

    End Class

End Namespace
