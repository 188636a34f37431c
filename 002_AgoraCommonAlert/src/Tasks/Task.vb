' Each class is one kind of alert task step derived from Alert_Task_Process: an exit step, a file
' function, a batch of SYTAREL jobs, a report desk publish and a report desk save. Every class
' writes its settings into a script buffer as KEY=value lines in AppendProcessScript. It reads
' them back one Code/Value pair at a time in DecodeProcessScript, which passes each pair to the
' base class before matching its own keys. AppendProcessDebugScript writes a readable dump of the
' same settings. For on-screen text, Description, UnformatedDescription and BuildProcessDetails
' look up translation keys through Common.oGlobLang.TransMes and grow the ProcessCounter and
' Details HTML buffers, which are passed ByRef.
Imports System.Drawing
Namespace Tasks
    Public Class Alert_Task_ExitTask
        Inherits Alert_Task_Process
        Public Sub New()
            ' The name passed to the base is a translation key, so Description and
            ' UnformatedDescription show its translated text rather than the raw key.
            MyBase.New("@EXIT_TASK", "Images/ExitTask.gif", Alert_Task_Process.ProcessTypes.Is_ExitTask)
        End Sub
         
        Public Overrides ReadOnly Property Description() As String
            Get
                ' The translated name is wrapped in a blue font tag; UnformatedDescription returns
                ' the same text without the markup.
                Return "<Font color=" & Common.ConvertColorToColorCode(Drawing.Color.Blue) & ">" & _
               Common.oGlobLang.TransMes(Me.Name) & _
               "</Font>"
            End Get
        End Property
        ''' <summary>
        ''' The exit step has no settings of its own, so its script, debug text and decoding all
        ''' come from the base class unchanged.
        ''' </summary>
        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub
        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub
        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
            ' After the counter entry, the translated name goes into Details in red with its own
            ' break, and then one more break is added to each buffer.
            AppendProcessCounter(ProcessCounter)
            Details = Details & _
              "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & Common.oGlobLang.TransMes(Me.Name) & "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"
            Details = Details & "<Br>"
        End Sub
        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)
        End Sub
        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get

                Return Common.oGlobLang.TransMes(Me.Name)
            End Get
        End Property
    End Class
    Public Class Alert_Task_Function
        Inherits Alert_Task_Process
        ''' <summary>
        ''' The script stores these as plain integers, for example FUNCTION=5 for File_Delete, so
        ''' changing a value would change the meaning of scripts that were already saved.
        ''' </summary>
        Public Enum Function_Types
            File_Exists = 0
            File_Copy = 1
            File_Rename = 2
            File_Date = 3
            File_Time = 4
            File_Delete = 5
            File_Date_Relative = 6
        End Enum

        ''' <summary>
        ''' This is held as an Integer rather than as the enum, so a decoded script can hold a
        ''' number outside 0 to 6; GetFunctionString returns an empty string for such a value.
        ''' </summary>
        Private mvarFunctionID As Integer
        ''' <summary>
        ''' Free text that is written out and read back exactly as it is, under the ALERT_SUCCESS
        ''' key.
        ''' </summary>
        Private mvarSuccess As String

        Public ReadOnly Property FunctionID() As Alert_Task_Function.Function_Types
            Get
                FunctionID = mvarFunctionID
            End Get
        End Property

        Public Property Success() As String
            Get
                Success = mvarSuccess
            End Get
            Set(ByVal value As String)
                mvarSuccess = value
            End Set
        End Property

        Public Sub New(ByRef ProcName As String, ByVal FunctionID As Function_Types, ByVal Success As String, ByVal Image As String)
            ' The caller chooses the name and image, so one class covers every file function and
            ' FunctionID alone tells them apart.
            MyBase.New(ProcName, Image, Alert_Task_Process.ProcessTypes.Is_Function)
            mvarFunctionID = FunctionID
            mvarSuccess = Success
        End Sub

        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            ' The debug text shows both the number and a readable label; File_Copy, for example,
            ' gives "Function Type = 1 ( File Copy)".
            CurrentBuffer = CurrentBuffer & "Function Type = " & mvarFunctionID & " ( " & GetFunctionString() & ")" & vbCrLf
            CurrentBuffer = CurrentBuffer & "Success = " & mvarSuccess & vbCrLf

        End Sub
        Private Function GetFunctionString() As String
            Select Case mvarFunctionID
                Case Function_Types.File_Exists
                    GetFunctionString = "File Exists"
                Case Function_Types.File_Copy
                    GetFunctionString = "File Copy"
                Case Function_Types.File_Rename
                    GetFunctionString = "File Rename"
                Case Function_Types.File_Date
                    GetFunctionString = "File Date"
                Case Function_Types.File_Time
                    GetFunctionString = "File Time"
                Case Function_Types.File_Delete
                    GetFunctionString = "File Delete"
                Case Function_Types.File_Date_Relative
                    GetFunctionString = "File Date Relative"
                Case Else
                    GetFunctionString = ""
            End Select
        End Function
        ''' <summary>
        ''' Unlike the other tasks, this does not add the base-class script, so only FUNCTION and
        ''' ALERT_SUCCESS are written. File_Rename with Success "OK" gives FUNCTION=2 and
        ''' ALERT_SUCCESS=OK.
        ''' </summary>
        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            CurrentBuffer = CurrentBuffer & "FUNCTION=" & mvarFunctionID & vbCrLf
            CurrentBuffer = CurrentBuffer & "ALERT_SUCCESS=" & mvarSuccess & vbCrLf
        End Sub
        ''' <summary>
        ''' AppendSuperClassData and AppendSuperClassDebugData give callers the base-class output on
        ''' its own, because the two overrides above leave it out.
        ''' </summary>
        Public Sub AppendSuperClassData(ByRef Currentbuffer As String)
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub
        Public Sub AppendSuperClassDebugData(ByRef CurrentBuffer As String)
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub
        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            ' The base class sees every pair first, and codes that match neither case below are
            ' ignored here.
            MyBase.DecodeProcessScript(Code, Value)
            Select Case Code
                Case "FUNCTION"
                    ' The script string is converted to Integer implicitly, so a value that is not
                    ' numeric raises an InvalidCastException.
                    mvarFunctionID = Value
                Case "ALERT_SUCCESS"
                    mvarSuccess = Value
            End Select
        End Sub
        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
            AppendProcessCounter(ProcessCounter)
            ' The text comes from the fixed key "@ALERT_FUNCTN" and not from this task's name, so
            ' every file function shows the same line.
            Details = Details & _
              "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & Common.oGlobLang.TransMes("@ALERT_FUNCTN") & "</Font><br>"
            Details = Details & "<br>"
            ProcessCounter = ProcessCounter & "<br>"
        End Sub
    End Class

    Public Class Alert_Task_SYTAREL
        Inherits Alert_Task_Process
        ''' <summary>
        ''' A mutable holder for one SYTAREL job. Being a class, a task fetched from Items is the
        ''' stored object itself.
        ''' </summary>
        Public Class SYTARELTask
            Public ConnectionCode As String
            Public Name As String
            Public ObjType As SYTARELObjectTypes
            Public GUID As String
            Public ProcType As SYTARELProcessTypes
        End Class
        ''' <summary>
        ''' These have no explicit values, so they count up from 0: Is_Budget is 0, Is_Budget_Group
        ''' is 1 and Is_Workbook is 2. The script stores these numbers, so the order must not
        ''' change.
        ''' </summary>
        Public Enum SYTARELObjectTypes
            Is_Budget
            Is_Budget_Group
            Is_Workbook
        End Enum

        ''' <summary>
        ''' Also numbered from 0, with Is_RecalculateAll as 0 and Is_Transfer as 4, and these
        ''' numbers are stored in the script as well.
        ''' </summary>
        Public Enum SYTARELProcessTypes
            Is_RecalculateAll
            Is_RecalculateXL
            Is_RecalculateVisionXL
            Is_Validate
            Is_Transfer
        End Enum
        ''' <summary>
        ''' The jobs are kept in the order they were added, and that order is how they are written
        ''' and read back.
        ''' </summary>
        Dim Items As New System.Collections.Generic.List(Of SYTARELTask)

        ''' <summary>
        ''' Decoding only appends tasks, so any tasks already here stay in front of the decoded ones
        ''' unless Clear is called first.
        ''' </summary>
        Public Sub Clear()
            Items.Clear()
        End Sub
        Public Sub Add(ByVal Item As SYTARELTask)
            Items.Add(Item)
        End Sub
        ''' <summary>
        ''' Builds one task from its separate parts and stores it through the other Add overload.
        ''' </summary>
        Public Sub Add(ByVal Objtype As SYTARELObjectTypes, ByVal GUID As String, ByVal ProcType As SYTARELProcessTypes, ByVal ConnectionCode As String, ByVal Name As String)
            Dim lvarSYTARELTask As New SYTARELTask
            lvarSYTARELTask.ConnectionCode = ConnectionCode
            lvarSYTARELTask.GUID = GUID
            lvarSYTARELTask.Name = Name
            lvarSYTARELTask.ObjType = Objtype
            lvarSYTARELTask.ProcType = ProcType
            Add(lvarSYTARELTask)
        End Sub

        ReadOnly Property Count() As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>
        ''' This is the default property, so obj(i) returns the i-th task; an index outside 0 to
        ''' Count-1 makes the List throw an ArgumentOutOfRangeException.
        ''' </summary>
        Default ReadOnly Property Task(ByVal index As Integer) As SYTARELTask
            Get
                Return Items.Item(index)
            End Get
        End Property

        Public Sub New()
            ' No image path is given, and the name key "@BGT_CAPTION1" is also the one
            ' BuildProcessDetails shows.
            MyBase.New("@BGT_CAPTION1", "", Alert_Task_Process.ProcessTypes.Is_SYTAREL)

        End Sub
        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            ' The debug text leaves out the task list and contains only the base-class output.
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub
        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            ' Each task produces five lines, and SYTAREL_ObjType always comes first. A workbook
            ' with Is_Validate gives SYTAREL_ObjType=2 and, three lines later, SYTAREL_ProcType=3.
            ' The base-class lines come after all the tasks.
            For loopCount = 0 To Items.Count - 1
                CurrentBuffer = CurrentBuffer & "SYTAREL_ObjType=" & CInt(Items.Item(loopCount).ObjType) & vbCrLf
                CurrentBuffer = CurrentBuffer & "SYTAREL_Name=" & Items.Item(loopCount).Name & vbCrLf
                CurrentBuffer = CurrentBuffer & "SYTAREL_ConnectionCode=" & Items.Item(loopCount).ConnectionCode & vbCrLf
                CurrentBuffer = CurrentBuffer & "SYTAREL_ProcType=" & CInt(Items.Item(loopCount).ProcType) & vbCrLf
                CurrentBuffer = CurrentBuffer & "SYTAREL_GUID=" & Items.Item(loopCount).GUID & vbCrLf
            Next
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub
        ''' <summary>
        ''' Each SYTAREL_ObjType line starts a new task and every other SYTAREL_ key fills in the most
        ''' recently added one. A script must therefore give SYTAREL_ObjType first for each task, as
        ''' AppendProcessScript does.
        ''' </summary>
        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)
            Dim localSYTARELTask As New SYTARELTask
            Select Case Code
                Case "SYTAREL_ObjType"
                    localSYTARELTask = New SYTARELTask
                    ' The text is converted to Integer and then implicitly to the enum, so a value
                    ' outside 0 to 2 is stored without any error.
                    localSYTARELTask.ObjType = CInt(Value)
                    Add(localSYTARELTask)
                Case "SYTAREL_Name"
                    ' This needs at least one task already in the list. If a SYTAREL_ key arrives
                    ' before any SYTAREL_ObjType, Items.Item(-1) throws ArgumentOutOfRangeException.
                    localSYTARELTask = Items.Item(Items.Count - 1)
                    ' The reference taken from Items points to the stored task, so setting the
                    ' field updates the list entry and it does not need to be put back.
                    localSYTARELTask.Name = Value
                Case "SYTAREL_ConnectionCode"
                    localSYTARELTask = Items.Item(Items.Count - 1)
                    localSYTARELTask.ConnectionCode = Value
                Case "SYTAREL_ProcType"
                    localSYTARELTask = Items.Item(Items.Count - 1)
                    ' This works like ObjType: the number is converted with CInt and no range
                    ' check is made.
                    localSYTARELTask.ProcType = CInt(Value)
                Case "SYTAREL_GUID"
                    localSYTARELTask = Items.Item(Items.Count - 1)
                    localSYTARELTask.GUID = Value
            End Select
        End Sub
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "<Font color=" & Common.ConvertColorToColorCode(Drawing.Color.Blue) & ">" & _
               Common.oGlobLang.TransMes(Me.Name) & _
               "</Font>"
            End Get
        End Property
        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
            ' Apart from its key, this is laid out like the other tasks: the counter, a red title
            ' line and one break added to each buffer.
            AppendProcessCounter(ProcessCounter)
            Details = Details & _
              "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & Common.oGlobLang.TransMes("@BGT_CAPTION1") & "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"
            Details = Details & "<br>"
        End Sub
        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get

                Return Common.oGlobLang.TransMes(Me.Name)
            End Get
        End Property
    End Class

    Public Class Alert_Task_NetEnterprise_Publish
        Inherits Alert_Task_Process
        Public Const PUBLISHABLEONLY As String = "Publishable Only"
        Public Const STARTCATEGORY As String = "Starting Category"
        Public Const FIXEDCATEGORY As String = "Fixed Category"
        Public Const SELECTEDNODEID As String = "Selected Node ID"
        Public Const SELECTEDNODEPATH As String = "Selected Node Path"
        Public Const SELECTEDNODECATEGORY As String = "Selected Node Category"

        ''' <summary>
        ''' This is the default used by the parameterless constructor, and it stays in place unless
        ''' a Category line is decoded.
        ''' </summary>
        Private mvarCategory As Integer = 100100
        Private mvarNodeID As String
        Private mvarNodePath As String

        Public Sub New()
            ' The name holds two keys separated by a space. Description, BuildProcessDetails and
            ' UnformatedDescription translate "@REP_DSK_TITLE" and "@FILE_PUBLISH" one at a time
            ' and join them with a space.
            MyBase.New("@REP_DSK_TITLE @FILE_PUBLISH", "Images/RDSave.gif", Alert_Task_Process.ProcessTypes.Is_NetEnterprisePublish)
        End Sub


        ''' <summary>
        ''' This sets the three publish settings directly, which is an alternative to decoding them
        ''' from a script.
        ''' </summary>
        Public Sub New(ByVal Category As Integer, ByVal NodeID As String, ByVal NodePath As String)
            MyBase.New("@REP_DSK_TITLE @FILE_PUBLISH", "Images/RDSave.gif", Alert_Task_Process.ProcessTypes.Is_NetEnterprisePublish)
            mvarCategory = Category
            mvarNodeID = NodeID
            mvarNodePath = NodePath
        End Sub

        Public Property Category() As Integer
            Get
                Category = mvarCategory
            End Get
            Set(ByVal value As Integer)
                mvarCategory = value
            End Set
        End Property

        Public Property NodeID() As String
            Get
                NodeID = mvarNodeID
            End Get
            Set(ByVal value As String)
                mvarNodeID = value
            End Set
        End Property

        Public Property NodePath() As String
            Get
                NodePath = mvarNodePath
            End Get
            Set(ByVal value As String)
                mvarNodePath = value
            End Set
        End Property

        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            ' The labels are padded so the values line up in the debug dump, and the base-class
            ' dump follows them.
            CurrentBuffer = CurrentBuffer & "Category : " & mvarCategory & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodeID   : " & mvarNodeID & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodePath : " & mvarNodePath & vbCrLf
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub

        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            ' The keys written here are the ones DecodeProcessScript matches. With the defaults,
            ' the first line is Category=100100.
            CurrentBuffer = CurrentBuffer & "Category=" & mvarCategory & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodeID=" & mvarNodeID & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodePath=" & mvarNodePath & vbCrLf
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub

        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)
            Select Case Code
                Case "Category"
                    ' The value is converted to Integer implicitly, so a Category value that is
                    ' not numeric throws an InvalidCastException.
                    mvarCategory = Value
                Case "NodeID"
                    mvarNodeID = Value
                Case "NodePath"
                    mvarNodePath = Value
            End Select
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                ' The two keys are translated separately and joined with a space inside one blue
                ' font tag.
                Return "<Font color=" & Common.ConvertColorToColorCode(Drawing.Color.Blue) & ">" & _
           Common.oGlobLang.TransMes("@REP_DSK_TITLE") & " " & _
           Common.oGlobLang.TransMes("@FILE_PUBLISH") & _
           "</Font>"
            End Get
        End Property

        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
            AppendProcessCounter(ProcessCounter)
            ' The details line uses the same two translated keys, in red, followed by one extra
            ' break in each buffer.
            Details = Details & _
          "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & Common.oGlobLang.TransMes("@REP_DSK_TITLE") & " " & _
          Common.oGlobLang.TransMes("@FILE_PUBLISH") & _
          "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"
            Details = Details & "<br>"
        End Sub

        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                Return Common.oGlobLang.TransMes("@REP_DSK_TITLE") & " " & _
                       Common.oGlobLang.TransMes("@FILE_PUBLISH")
            End Get
        End Property
    End Class

    Public Class Alert_Task_NetEnterprise_Save
        Inherits Alert_Task_Process

        Public Const REPORTDESK_NODEID As String = "Report Desk Save Node ID"
        Public Const REPORTDESK_NODEPATH As String = "Report Desk Save Node Path"
        Public Const REPORTDESK_FILENAME As String = "Report Desk Save Filename"
        Public Const REPORTDESK_CATEGORY As String = "Report Desk Save Category"

        ''' <summary>
        ''' This is the same default category that the publish task uses when it is built without
        ''' arguments.
        ''' </summary>
        Private mvarCategory As Integer = 100100
        Private mvarNodeID As String
        Private mvarNodePath As String
        ''' <summary>
        ''' The save task keeps a file name in addition to the three publish settings, and it
        ''' travels under the SaveFilename key.
        ''' </summary>
        Private mvarSaveFilename As String
        Public Sub New()
            MyBase.New("@REP_DSK_TITLE @FILE_SAVE", "Images/RDSave.gif", Alert_Task_Process.ProcessTypes.Is_NetEnterpriseSave)
        End Sub

        Public Sub New(ByVal Category As Integer, ByVal NodeID As String, ByVal NodePath As String, ByVal Filename As String)
            ' The name key pairs "@REP_DSK_TITLE" with "@FILE_SAVE", and the display members
            ' translate these two separately.
            MyBase.New("@REP_DSK_TITLE @FILE_SAVE", "Images/RDSave.gif", Alert_Task_Process.ProcessTypes.Is_NetEnterpriseSave)
            mvarCategory = Category
            mvarNodeID = NodeID
            mvarNodePath = NodePath
            mvarSaveFilename = Filename
        End Sub

        Public Property Category() As Integer
            Get
                Category = mvarCategory
            End Get
            Set(ByVal value As Integer)
                mvarCategory = value
            End Set
        End Property

        Public Property NodeID() As String
            Get
                NodeID = mvarNodeID
            End Get
            Set(ByVal value As String)
                mvarNodeID = value
            End Set
        End Property

        Public Property NodePath() As String
            Get
                NodePath = mvarNodePath
            End Get
            Set(ByVal value As String)
                mvarNodePath = value
            End Set
        End Property

        Public Property SaveFilename() As String
            Get
                Return mvarSaveFilename
            End Get
            Set(ByVal value As String)
                mvarSaveFilename = value
            End Set
        End Property

        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            ' The dump has the same layout as the publish task's, plus a Filename line, and the
            ' base-class dump comes after it.
            CurrentBuffer = CurrentBuffer & "Category : " & mvarCategory & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodeID   : " & mvarNodeID & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodePath : " & mvarNodePath & vbCrLf
            CurrentBuffer = CurrentBuffer & "Filename : " & mvarSaveFilename & vbCrLf
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub

        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            ' The four settings are written before the base-class lines, and each key matches a
            ' case in DecodeProcessScript.
            CurrentBuffer = CurrentBuffer & "Category=" & mvarCategory & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodeID=" & mvarNodeID & vbCrLf
            CurrentBuffer = CurrentBuffer & "NodePath=" & mvarNodePath & vbCrLf
            CurrentBuffer = CurrentBuffer & "SaveFilename=" & mvarSaveFilename & vbCrLf
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub

        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)
            Select Case Code
                Case "Category"
                    ' The string is converted implicitly to Integer, and a value that is not
                    ' numeric throws an exception.
                    mvarCategory = Value
                Case "NodeID"
                    mvarNodeID = Value
                Case "NodePath"
                    mvarNodePath = Value
                Case "SaveFilename"
                    ' The file name is stored as given, and an empty value gives an empty name.
                    mvarSaveFilename = Value
            End Select
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                ' The text is the translated report desk title and the save label, shown in blue.
                Return "<Font color=" & Common.ConvertColorToColorCode(Drawing.Color.Blue) & ">" & _
           Common.oGlobLang.TransMes("@REP_DSK_TITLE") & " " & _
           Common.oGlobLang.TransMes("@FILE_SAVE") & _
           "</Font>"
            End Get
        End Property

        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
            AppendProcessCounter(ProcessCounter)
            ' This matches the publish task except that "@FILE_SAVE" takes the place of
            ' "@FILE_PUBLISH".
            Details = Details & _
          "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & Common.oGlobLang.TransMes("@REP_DSK_TITLE") & " " & _
          Common.oGlobLang.TransMes("@FILE_SAVE") & _
          "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"
            Details = Details & "<br>"
        End Sub

        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                ' This is the same text as Description without the font tag.
                Return Common.oGlobLang.TransMes("@REP_DSK_TITLE") & " " & _
                       Common.oGlobLang.TransMes("@FILE_SAVE")
            End Get
        End Property
    End Class

End Namespace
