' Holds one alert task's header fields, its ordered list of processes and its schedules, and
' converts them to and from code/value text buffers with csScript. Get_SendBuffer writes the
' header plus the process list, which GetTaskScript flattens into the "Conditions" value.
' Set_SentBuffer reads that buffer back and passes "Conditions" to Processes.DecodeTaskScript,
' which rebuilds the process objects. Both stores are 1-based arrays that grow in steps of five,
' and Clear allocates them, so it must run before any AddNew; both constructors call it. Each
' process's Index field is kept equal to its array position on add, remove and move.
#Region "Imports..."

Imports Microsoft.VisualBasic

#End Region

Namespace Tasks

    Public Class Alert_Task

#Region "Variables..."

        ''' <summary>
        ''' Schedules_Store is a Structure, so calls made through this field change the task's own
        ''' copy; assigning the field to a local variable would produce a separate copy.
        ''' </summary>
        Public Schedules As Schedules_Store

        ''' <summary>
        ''' The initial 1 is overwritten with 0 by Clear, which both constructors run before
        ''' anything else.
        ''' </summary>
        Private mvarServerID As Integer = 1
        Private mvarTaskID As Integer
        Private mvarCategory As Integer
        Private mvarUID As Double
        Private mvarCreatedBy As String
        Private mvarModifiedBy As String
        Private mvarDescription As String
        Private mvarUserID As String
        ''' <summary>
        ''' Kept as plain text in memory; it is encoded only when Get_SendBuffer writes it out.
        ''' </summary>
        Private mvarUserPassword As String
        Private mvarScriptLog As String
        Private mvarNotes As String
        Private mvarModifiedDate As Date
        ''' <summary>
        ''' Travels in buffers under the code "DepTaskID" as 1 or 0, not under its own name.
        ''' </summary>
        Private mvarAllowOtherUserAccess As Boolean
        ''' <summary>
        ''' The process list; GetTaskScript serializes it and DecodeTaskScript rebuilds it.
        ''' </summary>
        Public Processes As Alert_Process_Store

#End Region

#Region "Properties..."

        Public Property Notes() As String
            Get
                ' Unlike most other string properties here, Notes is stored without trimming.
                Notes = mvarNotes
            End Get
            Set(ByVal Value As String)
                mvarNotes = Value
            End Set
        End Property

        Public Property AllowOtherUserAccess() As Boolean
            Get
                AllowOtherUserAccess = mvarAllowOtherUserAccess
            End Get
            Set(ByVal Value As Boolean)
                mvarAllowOtherUserAccess = Value
            End Set
        End Property

        Public Property CreatedBy() As String
            Get
                CreatedBy = mvarCreatedBy
            End Get
            Set(ByVal Value As String)
                ' Trim removes leading and trailing spaces, and Trim of Nothing gives an empty
                ' string, so this getter never returns Nothing once the setter has run.
                mvarCreatedBy = Trim(Value)
            End Set
        End Property

        Public Property ModifiedBy() As String
            Get
                ModifiedBy = mvarModifiedBy
            End Get
            Set(ByVal Value As String)
                mvarModifiedBy = Trim(Value)
            End Set
        End Property

        Public Property ModifiedDate() As Date
            Get
                ModifiedDate = mvarModifiedDate
            End Get
            Set(ByVal Value As Date)
                mvarModifiedDate = Value
            End Set
        End Property

        Public Property TaskID() As Integer
            Get
                TaskID = mvarTaskID
            End Get
            Set(ByVal Value As Integer)
                mvarTaskID = Value
            End Set
        End Property

        Public Property ServerID() As Integer
            Get
                ServerID = mvarServerID
            End Get
            Set(ByVal Value As Integer)
                mvarServerID = Value
            End Set
        End Property

        Public Property Category() As Integer
            Get
                Category = mvarCategory
            End Get
            Set(ByVal Value As Integer)
                mvarCategory = Value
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

        Public Property Description() As String
            Get
                Description = mvarDescription
            End Get
            Set(ByVal Value As String)
                mvarDescription = Trim(Value)
            End Set
        End Property

        Public Property UserID() As String
            Get
                UserID = mvarUserID
            End Get
            Set(ByVal Value As String)
                mvarUserID = Trim(Value)
            End Set
        End Property

        Public Property UserPassword() As String
            Get
                UserPassword = mvarUserPassword
            End Get
            Set(ByVal Value As String)
                mvarUserPassword = Trim(Value)
            End Set
        End Property

        Public Property ScriptLog() As String
            Get
                ScriptLog = mvarScriptLog
            End Get
            Set(ByVal Value As String)
                mvarScriptLog = Trim(Value)
            End Set
        End Property

        ''' <summary>
        ''' Appends each field as a code/value pair in a fixed order; Set_SentBuffer matches pairs
        ''' by code, so the order matters only for readability.
        ''' </summary>
        Public Function Get_SendBuffer() As String

            Dim Buff As String = ""
            Dim oScript As Agora.Engine.csScript = NewScript()
            With oScript
                .Add2(Buff, "TaskID", TaskID)
                .Add2(Buff, "UID", UID)
                .Add2(Buff, "ServerID", mvarServerID)
                .Add2(Buff, "Category", Category)
                .Add2(Buff, "Description", Description)
                ' The flag is sent as 1 or 0; Set_SentBuffer turns it back into a Boolean by
                ' comparing the value with 1.
                .Add2(Buff, "DepTaskID", IIf(AllowOtherUserAccess, 1, 0))
                .Add2(Buff, "ModifiedDate", ModifiedDate)
                .Add2(Buff, "ModifiedBy", ModifiedBy)
                .Add2(Buff, "Notes", Notes)
                .Add2(Buff, "CreatedBy", CreatedBy)
                .Add2(Buff, "UserID", UserID)
                ' An empty password is sent as empty. Any other password is passed through
                ' PasswordCode with the same key literal that Set_SentBuffer gives PasswordDecode,
                ' so the two literals must stay the same.
                .Add2(Buff, "UserPassword", IIf(UserPassword = "", "", oLibrary.PasswordCode("PASSWORD_KEY_PLACEHOLDER", UserPassword)))
                ' The task script holds its own "Code=value" lines and CRLFs; it is converted with
                ' Convert_TextToSafe here and restored with Convert_SafeToText on read, before it
                ' is decoded.
                .Add2(Buff, "Conditions", Convert_TextToSafe(GetTaskScript()))
                .Add2(Buff, "Conditions2", Convert_TextToSafe(ScriptLog))
                ' Macro and Reserved are always written empty, and Set_SentBuffer does not read
                ' them.
                .Add2(Buff, "Macro", "")
                .Add2(Buff, "Reserved", "")
            End With

            Return Buff

        End Function

        ''' <summary>
        ''' Overwrites only the fields whose codes appear in the buffer; unknown codes are ignored
        ''' and missing codes leave their current values. The process list is the exception, because
        ''' DecodeTaskScript clears it before rebuilding.
        ''' </summary>
        Public Sub Set_SentBuffer(ByVal buff As String)

            Dim oScript As Agora.Engine.csScript = NewScript()
            With oScript

                .Start(buff, False)
                Do Until .EOF
                    Select Case .Code
                        ' Values are assigned through VB's implicit conversions into the Integer,
                        ' Double and Date properties, and string fields pass through their
                        ' trimming setters.
                        Case "TaskID" : TaskID = .Value
                        Case "UID" : UID = .Value
                        Case "ServerID" : ServerID = .Value
                        Case "Category" : Category = .Value
                        Case "Description" : Description = .Value
                        ' Only a value equal to 1 gives True; 0, empty or any other number gives
                        ' False.
                        Case "DepTaskID" : AllowOtherUserAccess = (.Value = 1)
                        Case "ModifiedDate" : ModifiedDate = .Value
                        Case "ModifiedBy" : ModifiedBy = .Value
                        Case "Notes" : Notes = .Value
                        Case "CreatedBy" : CreatedBy = .Value
                        Case "UserID" : UserID = .Value
                        ' The decode call runs even when the value is empty, while the encode side
                        ' skips empty passwords.
                        Case "UserPassword" : UserPassword = oLibrary.PasswordDecode("PASSWORD_KEY_PLACEHOLDER", .Value)
                        ' Replaces the entire process list with the objects decoded from the
                        ' unwrapped script text.
                        Case "Conditions" : Processes.DecodeTaskScript(Convert_SafeToText(.Value))
                        Case "Conditions2" : ScriptLog = Convert_SafeToText(.Value)
                    End Select

                    ' Advancing on every pass, including for ignored codes, is what lets the loop
                    ' reach EOF.
                    .MoveNext()
                Loop

            End With

        End Sub

        ''' <summary>
        ''' Reads schedule entries and appends them to Schedules without clearing the ones already
        ''' there. The codes T, S and M only set pending values, and each "UID" pair creates a
        ''' schedule from whatever is pending. Pending values carry over, so for T=t1, S=30, M=Hi,
        ''' UID=7, UID=8 both schedules get t1, 30 and Hi. Each schedule's T/S/M must therefore come
        ''' before its UID.
        ''' </summary>
        Public Sub Decode_Schedule_Buffer(ByVal buff As String)

            Dim oScript As Agora.Engine.csScript = NewScript()
            Dim Msg As String = ""
            Dim Sec As Integer
            Dim Tim As Date

            With oScript

                .Start(buff, False)
                Do Until .EOF
                    Select Case .Code
                        Case "T" : Tim = .Value
                        Case "S" : Sec = .Value
                        Case "M" : Msg = .Value
                        Case "UID" : Schedules.AddNew(New Alert_Schedule(Tim, Msg, Sec, .Value))
                    End Select
                    .MoveNext()
                Loop

            End With

        End Sub

        ''' <summary>
        ''' Besides resetting the fields, this reallocates both stores (Max 5, Count 0), which
        ''' AddNew needs before it can index the arrays. ModifiedDate is set to the current time
        ''' rather than an empty date.
        ''' </summary>
        Sub Clear()

            Schedules.Clear()
            Processes.Clear()

            AllowOtherUserAccess = False
            CreatedBy = ""
            ModifiedBy = ""
            ModifiedDate = Now
            TaskID = 0
            ServerID = 0
            Category = 0
            UID = 0
            Description = ""
            UserID = ""
            UserPassword = ""
            ScriptLog = ""
            Notes = ""

        End Sub

#End Region

#Region "Methods..."

        ''' <summary>
        ''' Duplicates the process at position ProcIndex and appends the copy at the end. It
        ''' serializes the source with AppendProcessScript, creates an empty object of the matching
        ''' class, and replays every code/value pair into that object's DecodeProcessScript.
        ''' </summary>
        Public Sub Copy(ByVal ProcIndex As Integer)

            Dim oScriptIn As Agora.Engine.csScript = NewScript()
            Dim buff As String = ""
            Dim oProc As Alert_Task_Process = Nothing
            ' ProcIndex is an Integer, so this calls the position-based GetProcess overload, not
            ' the one that matches by UID.
            Processes.GetProcess(ProcIndex).AppendProcessScript(buff)

            ' The concrete class is chosen from ProcType; function processes need a second choice
            ' based on FunctionID.
            Select Case Processes.GetProcess(ProcIndex).ProcType
                Case Alert_Task_Process.ProcessTypes.Is_Command_Line : oProc = New Alert_Task_CommandLine
                Case Alert_Task_Process.ProcessTypes.Is_Delay : oProc = New Alert_Task_Delay
                Case Alert_Task_Process.ProcessTypes.Is_Email : oProc = New Alert_Task_Email
                Case Alert_Task_Process.ProcessTypes.Is_Function
                    ' The cast requires every process whose type is Is_Function to be an
                    ' Alert_Task_Function.
                    Select Case CType(Processes.GetProcess(ProcIndex), Alert_Task_Function).FunctionID
                        Case Alert_Task_Function.Function_Types.File_Copy : oProc = New Functions.FunctionCopy
                        Case Alert_Task_Function.Function_Types.File_Date : oProc = New Functions.FunctionDate
                        Case Alert_Task_Function.Function_Types.File_Delete : oProc = New Functions.FunctionDelete
                        Case Alert_Task_Function.Function_Types.File_Exists : oProc = New Functions.FunctionExists
                        Case Alert_Task_Function.Function_Types.File_Rename : oProc = New Functions.FunctionRename
                        Case Alert_Task_Function.Function_Types.File_Time : oProc = New Functions.FunctionTime
                        Case Alert_Task_Function.Function_Types.File_Date_Relative : oProc = New Functions.FunctionDateRelative
                    End Select
                Case Alert_Task_Process.ProcessTypes.Is_Reschedule : oProc = New Alert_Task_Reschedule
                Case Alert_Task_Process.ProcessTypes.Is_RescheduleError : oProc = New Alert_Task_ErrorReschedule
                Case Alert_Task_Process.ProcessTypes.Is_Workstation : oProc = New Alert_Task_NetMessage
                Case Alert_Task_Process.ProcessTypes.Is_ExitTask : oProc = New Alert_Task_ExitTask
                Case Alert_Task_Process.ProcessTypes.Is_Excel : oProc = New Alert_Task_Excel
                Case Alert_Task_Process.ProcessTypes.Is_Executive : oProc = New Alert_Task_Executive
                Case Alert_Task_Process.ProcessTypes.Is_Word : oProc = New Alert_Task_Word
                Case Alert_Task_Process.ProcessTypes.Is_ETL : oProc = New Alert_Task_ETL
                Case Alert_Task_Process.ProcessTypes.Is_Budget : oProc = New Alert_Task_Budget
                Case Alert_Task_Process.ProcessTypes.Is_ErrorMessage : oProc = New Alert_Task_ErrorMessage
                Case Alert_Task_Process.ProcessTypes.Is_Cache : oProc = New Alert_Task_Cache
                Case Alert_Task_Process.ProcessTypes.Is_NetEnterpriseSave : oProc = New Alert_Task_NetEnterprise_Save
                Case Alert_Task_Process.ProcessTypes.Is_NetEnterpriseUpdate : oProc = New Alert_Task_NetEnterprise_Update
                Case Alert_Task_Process.ProcessTypes.Is_NetEnterprisePublish : oProc = New Alert_Task_NetEnterprise_Publish
                Case Alert_Task_Process.ProcessTypes.Is_SYTAREL : oProc = New Alert_Task_SYTAREL

            End Select

            With oScriptIn

                .Start(buff, False)
                Do Until .EOF
                    oProc.DecodeProcessScript(.Code, .Value)
                    .MoveNext()
                Loop

            End With

            ' AddNew sets the copy's Index to the new Count, so the duplicate always becomes the
            ' last process.
            Processes.AddNew(oProc)

        End Sub

        ''' <summary>
        ''' Each process appends its own text to the two shared ByRef strings, in list order, so the
        ''' caller receives the details of the whole task in one pass.
        ''' </summary>
        Public Sub BuildProcessDetails(ByRef LeftSide As String, ByRef RightSide As String)

            For x As Integer = 1 To Processes.Count
                Processes.GetProcess(x).BuildProcessDetails(LeftSide, RightSide)
            Next

        End Sub

        ''' <summary>
        ''' No bounds check is made here; callers must pass SelIndex greater than 1 to move up and
        ''' less than Count to move down, or the swap reaches outside the used slots.
        ''' </summary>
        Public Sub MoveProcess(ByVal SelIndex As Integer, ByVal IsUp As Boolean)

            If IsUp Then
                Processes.MoveUp(SelIndex)
            Else
                Processes.MoveDown(SelIndex)
            End If

        End Sub

        Sub New()

            Clear()

        End Sub

        ''' <summary>
        ''' Assigns the backing fields directly, so unlike the property setters these values are not
        ''' trimmed. A Nothing password is stored as an empty string.
        ''' </summary>
        Sub New(ByVal UID As Double, ByVal CreatedBy As String, ByVal UserID As String, ByVal UserPassword As String)

            Clear()
            Me.mvarUID = UID
            Me.mvarCreatedBy = CreatedBy
            Me.mvarUserID = UserID
            Me.mvarUserPassword = IIf(UserPassword Is Nothing, "", UserPassword)

        End Sub

        ''' <summary>
        ''' Each process is written as a "ProcessType=" line, the lines from its own
        ''' AppendProcessScript, a "UniqueProcessID=" line and a blank line. DecodeTaskScript
        ''' depends on this order: ProcessType creates the object and UniqueProcessID commits it to
        ''' the list.
        ''' </summary>
        Function GetTaskScript() As String

            Dim ReturnString As String = ""

            For y As Integer = 1 To Processes.Count
                ReturnString = ReturnString & "ProcessType=" & Processes.Processes(y).Type & vbCrLf
                Processes.Processes(y).AppendProcessScript(ReturnString)
                ReturnString = ReturnString & "UniqueProcessID=" & Processes.Processes(y).UID & vbCrLf
                ReturnString = ReturnString & vbCrLf
            Next

            Return ReturnString

        End Function

        ''' <summary>
        ''' Builds a readable dump of the header and of each process's type, UID, image name and
        ''' debug lines. It leaves out the password and Notes.
        ''' </summary>
        Public Function GetTaskDebug() As String

            Dim DebugString As String = ""

            DebugString = DebugString & "TaskID = " & TaskID & vbCrLf
            DebugString = DebugString & "UID = " & UID & vbCrLf
            DebugString = DebugString & "ServerID = " & ServerID & vbCrLf
            DebugString = DebugString & "Category = " & Category & vbCrLf
            DebugString = DebugString & "Descritpion = " & Description & vbCrLf
            DebugString += "Allow Other To Use It = " & IIf(AllowOtherUserAccess, "Yes", "No") & vbCrLf
            DebugString = DebugString & "Modified Date = " & ModifiedDate & vbCrLf
            DebugString = DebugString & "Modified By = " & ModifiedBy & vbCrLf
            DebugString = DebugString & "Created By = " & CreatedBy & vbCrLf
            DebugString = DebugString & "User ID = " & UserID & vbCrLf
            DebugString = DebugString & "Script Log = " & ScriptLog & vbCrLf
            DebugString = DebugString & vbCrLf

            For y As Integer = 1 To Processes.Count
                DebugString = DebugString & "-------------------------------------------------" & vbCrLf
                DebugString = DebugString & "Type: " & Processes.Processes(y).Type & vbCrLf
                DebugString = DebugString & "UID: " & Processes.Processes(y).UID & vbCrLf
                DebugString = DebugString & "Image: " & Processes.Processes(y).Imagename & vbCrLf
                DebugString = DebugString & "*************************************************" & vbCrLf
                Processes.Processes(y).AppendProcessDebugScript(DebugString)
                DebugString = DebugString & "-------------------------------------------------" & vbCrLf
            Next

            Return DebugString

        End Function

#End Region

#Region "Structures..."

        ''' <summary>
        ''' Slot 0 of the array is never used: entries live at 1..Count, and Max is the highest
        ''' index the array currently allows.
        ''' </summary>
        Public Structure Schedules_Store

            Public Count As Integer

            Private Max As Integer
            Private mvarSchedules() As Alert_Schedule

            ''' <summary>
            ''' Grows in steps of five. After Clear the array covers 0..5, so the sixth add raises
            ''' Max to 10 and keeps the existing entries with ReDim Preserve.
            ''' </summary>
            Public Sub AddNew(ByVal [Sched] As Alert_Schedule)

                If Count = Max Then
                    Max = Max + 5
                    ReDim Preserve mvarSchedules(Max)
                End If
                Count = Count + 1
                mvarSchedules(Count) = Sched

            End Sub

            ''' <summary>
            ''' Does not check the index; positions run from 1 to Count.
            ''' </summary>
            Function GetSchedule(ByVal Index As Integer) As Alert_Schedule

                Return mvarSchedules(Index)

            End Function

            ''' <summary>
            ''' Returns the first schedule whose UID matches, or the default value of Alert_Schedule
            ''' when none matches.
            ''' </summary>
            Function Find(ByVal UID As Double) As Alert_Schedule

                For X As Integer = 1 To Count
                    If mvarSchedules(X).UID = UID Then Return mvarSchedules(X)
                Next

            End Function

            ''' <summary>
            ''' Returns the position of the first schedule whose time matches exactly, or 0 when
            ''' none does; Remove(Date) treats 0 as not found.
            ''' </summary>
            Function Find(ByVal inTime As Date) As Integer

                For X As Integer = 1 To Count
                    If mvarSchedules(X).TimeScheduled = inTime Then Return X
                Next

            End Function

            ''' <summary>
            ''' Compacts by copying every other entry into a new array. For example, with Count 4,
            ''' removing 2 moves entries 1, 3, 4 to positions 1, 2, 3. Count and Max both become 3,
            ''' so the next AddNew grows the array again.
            ''' </summary>
            Sub Remove(ByVal index As Integer)

                Dim XX As Integer
                Dim Cnt As Integer
                Dim tmp((Count - 1)) As Alert_Schedule
                For XX = 1 To Count
                    If XX <> index Then
                        Cnt = Cnt + 1
                        tmp(Cnt) = mvarSchedules(XX)
                    End If
                Next
                mvarSchedules = tmp
                Count = Cnt
                Max = Cnt

            End Sub

            Sub Remove(ByVal inDate As Date)

                Dim XX As Integer = Find(inDate)
                If XX <> 0 Then Remove(XX)

            End Sub

            ''' <summary>
            ''' Resets the count and allocates a fresh array with slots 0..5.
            ''' </summary>
            Sub Clear()

                Count = 0
                Max = 5
                ReDim mvarSchedules(5)

            End Sub

        End Structure

        ''' <summary>
        ''' Uses the same 1-based, grow-by-five scheme as Schedules_Store. Every stored process also
        ''' carries its position in Index, which each method here keeps up to date.
        ''' </summary>
        Public Structure Alert_Process_Store

            Public Processes() As Alert_Task_Process
            Public Count As Integer
            Public Max As Integer

            Sub Clear()

                ReDim Processes(5)
                Max = 5
                Count = 0

            End Sub

            ''' <summary>
            ''' Returns the object it was given, with Index now set to its position.
            ''' </summary>
            Function AddNew(ByVal inProcess As Alert_Task_Process) As Alert_Task_Process

                If Count = Max Then
                    Max = Max + 5
                    ReDim Preserve Processes(Max)
                End If

                Count = Count + 1
                Processes(Count) = inProcess
                Processes(Count).Index = Count

                Return inProcess

            End Function

            ''' <summary>
            ''' Replaces the first process whose UID matches; when nothing matches, nothing changes.
            ''' </summary>
            Sub SetProcess(ByVal inProcess As Alert_Task_Process, ByVal UID As Double)

                For X As Integer = 1 To Count
                    If Processes(X).UID = UID Then
                        Processes(X) = inProcess
                        Exit Sub
                    End If
                Next

            End Sub

            ''' <summary>
            ''' Overloads are resolved by argument type: a Double argument selects this UID search,
            ''' and an Integer argument selects the position lookup below.
            ''' </summary>
            Function GetProcess(ByVal UID As Double) As Alert_Task_Process

                For X As Integer = 1 To Count
                    If Processes(X).UID = UID Then
                        Return Processes(X)
                    End If
                Next

            End Function

            ''' <summary>
            ''' Returns the default Nothing for a position outside 1..Count instead of raising an
            ''' error.
            ''' </summary>
            Function GetProcess(ByVal Index As Integer) As Alert_Task_Process

                If Index > 0 And Index <= Count Then
                    Return Processes(Index)
                End If

            End Function

            ''' <summary>
            ''' Returns the position of the first process with this UID, or 0 when there is none.
            ''' </summary>
            Function Find(ByVal UID As Double) As Integer

                For X As Integer = 1 To Count
                    If Processes(X).UID = UID Then Return X
                Next

            End Function

#Region "Remove..."

            ''' <summary>
            ''' Removes every process with this UID, not just the first one, and renumbers the Index
            ''' of each process that remains. Max is set to the new Count, so the next AddNew grows
            ''' the array.
            ''' </summary>
            Sub Remove(ByVal UID As Double)

                Dim XX As Integer
                Dim Cnt As Integer
                Dim tmp((Count - 1)) As Alert_Task_Process

                For XX = 1 To Count
                    If Processes(XX).UID <> UID Then
                        Cnt = Cnt + 1
                        tmp(Cnt) = Processes(XX)
                        tmp(Cnt).Index = Cnt
                    End If
                Next

                Count = Cnt
                Max = Count

                Processes = tmp

            End Sub

#End Region

            ''' <summary>
            ''' Swaps the process with the one above it and rewrites both Index values so they still
            ''' match their positions.
            ''' </summary>
            Sub MoveUp(ByVal SelIndex As Integer)

                Dim oProc As Alert_Task_Process

                oProc = Processes(SelIndex - 1)
                Processes(SelIndex - 1) = Processes(SelIndex)
                Processes(SelIndex) = oProc
                Processes(SelIndex - 1).Index = SelIndex - 1
                Processes(SelIndex).Index = SelIndex

            End Sub

            ''' <summary>
            ''' Works like MoveUp, but swaps with the following slot.
            ''' </summary>
            Sub MoveDown(ByVal SelIndex As Integer)

                Dim oProc As Alert_Task_Process

                oProc = Processes(SelIndex + 1)
                Processes(SelIndex + 1) = Processes(SelIndex)
                Processes(SelIndex) = oProc
                Processes(SelIndex + 1).Index = SelIndex + 1
                Processes(SelIndex).Index = SelIndex

            End Sub

            ''' <summary>
            ''' Clears the list, then reads the lines as a sequence. "ProcessType" creates the
            ''' current object, the other codes fill it in, and "UniqueProcessID" sets its UID and
            ''' adds it. An unknown type sets Skip, so its lines are ignored until the next
            ''' UniqueProcessID.
            ''' </summary>
            Sub DecodeTaskScript(ByVal buff As String)

                Dim oScriptIn As Agora.Engine.csScript = NewScript()
                Dim Skip As Boolean
                Dim oProc As Alert_Task_Process = Nothing

                Clear()

                With oScriptIn

                    .Start(buff, False)
                    Do Until .EOF

                        Select Case .Code
                            Case "ProcessType"

                                Select Case .Value

                                    Case "EMail" : oProc = New Alert_Task_Email
                                    Case "CommandLine" : oProc = New Alert_Task_CommandLine
                                    Case "DELAY" : oProc = New Alert_Task_Delay
                                    Case "RESCHEDULE" : oProc = New Alert_Task_Reschedule
                                    Case "ExcelWorkBook" : oProc = New Alert_Task_Excel
                                    Case "NetMessage" : oProc = New Alert_Task_NetMessage
                                    Case "ErrorReschedule" : oProc = New Alert_Task_ErrorReschedule
                                    Case "ExitTask" : oProc = New Alert_Task_ExitTask
                                    ' Creates nothing here; the object for a function process
                                    ' comes from the "FUNCTION" line that follows.
                                    Case "AlertFunction"
                                    Case "AgoraWorkbook" : oProc = New Alert_Task_Executive
                                    Case "WordWorkBook" : oProc = New Alert_Task_Word
                                    Case "F9 ETL" : oProc = New Alert_Task_ETL
                                    Case "Budget" : oProc = New Alert_Task_Budget
                                    Case "ErrorMessage" : oProc = New Alert_Task_ErrorMessage
                                    Case "CACHE" : oProc = New Alert_Task_Cache
                                    Case "ReportDeskSave" : oProc = New Alert_Task_NetEnterprise_Save
                                    Case "ReportDeskUpdate" : oProc = New Alert_Task_NetEnterprise_Update
                                    Case "ReportDeskPublish" : oProc = New Alert_Task_NetEnterprise_Publish
                                    Case "SYTAREL" : oProc = New Alert_Task_SYTAREL
                                    Case Else
                                        Skip = True

                                End Select
                            Case "FUNCTION"

                                ' Maps the numeric function code to its class; for example, 0
                                ' gives FunctionExists and 6 gives FunctionDateRelative.
                                Select Case CInt(.Value)
                                    Case 1 : oProc = New Functions.FunctionCopy
                                    Case 3 : oProc = New Functions.FunctionDate
                                    Case 5 : oProc = New Functions.FunctionDelete
                                    Case 0 : oProc = New Functions.FunctionExists
                                    Case 2 : oProc = New Functions.FunctionRename
                                    Case 4 : oProc = New Functions.FunctionTime
                                    Case 6 : oProc = New Functions.FunctionDateRelative
                                End Select

                            ' Adds a process to the list only at this line, so a process block
                            ' without a UniqueProcessID line is never added.
                            Case "UniqueProcessID"
                                If Not Skip Then
                                    oProc.UID = .Value
                                    AddNew(oProc)
                                End If
                                ' Resetting Skip here means a single unknown type suppresses only
                                ' its own block.
                                Skip = False

                            Case Else
                                If Not Skip Then
                                    ' Any code other than those above is passed to the current
                                    ' object's DecodeProcessScript to interpret.
                                    oProc.DecodeProcessScript(.Code, .Value)
                                End If

                        End Select
                        .MoveNext()
                    Loop

                End With

            End Sub

        End Structure

#End Region

    End Class

End Namespace
