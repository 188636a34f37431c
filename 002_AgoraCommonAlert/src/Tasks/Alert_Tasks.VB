Imports Agora.Engine

Namespace Tasks

    Public Class Alert_Task_Delay
        Inherits Alert_Task_Process

        Private mvarDelayMins As Integer
        Private mvarDelayHours As Integer
        Private mvarDelayDays As Integer

        Public Property DelayMinutes() As Integer
            Get
                DelayMinutes = mvarDelayMins
            End Get
            Set(ByVal Value As Integer)
                mvarDelayMins = Value
            End Set
        End Property

        Public Property DelayHours() As Integer
            Get
                DelayHours = mvarDelayHours
            End Get
            Set(ByVal Value As Integer)
                mvarDelayHours = Value
            End Set
        End Property

        Public Property DelayDays() As Integer
            Get
                DelayDays = mvarDelayDays
            End Get
            Set(ByVal Value As Integer)
                mvarDelayDays = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New("@DELAY", "Images/Delay.gif", Alert_Task_Process.ProcessTypes.Is_Delay)
        End Sub

        Public Sub New(ByVal DelayMins As Integer, ByVal DelayHours As Integer, ByVal DelayDays As Integer)
            MyBase.New("@DELAY", "Images/Delay.gif", Alert_Task_Process.ProcessTypes.Is_Delay)
            mvarDelayDays = DelayDays
            mvarDelayHours = DelayHours
            mvarDelayMins = DelayMins
        End Sub

        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            CurrentBuffer = CurrentBuffer & "Delay Minutes: " & DelayMinutes & vbNewLine
            CurrentBuffer = CurrentBuffer & "Delay Hours  : " & DelayHours & vbNewLine
            CurrentBuffer = CurrentBuffer & "Delay Days   : " & DelayDays & vbNewLine
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub

        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            CurrentBuffer = CurrentBuffer & "DELAY_MIN=" & DelayMinutes & vbNewLine
            CurrentBuffer = CurrentBuffer & "DELAY_HOUR=" & DelayHours & vbNewLine
            CurrentBuffer = CurrentBuffer & "DELAY_DAY=" & DelayDays & vbNewLine
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub

        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)

            Select Case Code
                Case "DELAY_MIN" : DelayMinutes = CInt(Value)
                Case "DELAY_HOUR" : DelayHours = CInt(Value)
                Case "DELAY_DAY" : DelayDays = CInt(Value)
            End Select
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                Description = "<Font color=" & Common.ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes(Me.Name) & "</Font>"
            End Get
        End Property

        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)

            AppendProcessCounter(ProcessCounter)
            Details = Details & "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & oGlobLang.TransMes("@DELAY") & "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"

            Details = Details & "<br>"
        End Sub

        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                UnformatedDescription = oGlobLang.TransMes(Me.Name)
            End Get
        End Property
    End Class

    Public Class Alert_Task_CommandLine
        Inherits Alert_Task_Process

        Private mvarCommandData As String

        Public Sub New(ByVal inCommandData As String)
            MyBase.New("@COMMAND_LINE", "Images/CommandLine.gif", Alert_Task_Process.ProcessTypes.Is_Command_Line)
            mvarCommandData = inCommandData
        End Sub

        Public Sub New()
            MyBase.New("@COMMAND_LINE", "Images/CommandLine.gif", Alert_Task_Process.ProcessTypes.Is_Command_Line)
        End Sub

        Public Property CommandData() As String
            Get
                Return mvarCommandData
            End Get
            Set(ByVal Value As String)
                mvarCommandData = Value
            End Set
        End Property

        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            MyBase.DecodeProcessScript(Code, Value)

            Select Case Code
                Case "Commands" : CommandData = Value
            End Select
        End Sub

        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            CurrentBuffer = CurrentBuffer & "Commands=" & CommandData & vbNewLine
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub


        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            CurrentBuffer = CurrentBuffer & "Command Line Data: " & mvarCommandData & vbNewLine
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                Description = "<Font color=" & Common.ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes(Me.Name) & "</Font>"
            End Get
        End Property

        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
            AppendProcessCounter(ProcessCounter)
            Details = Details & "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & oGlobLang.TransMes("@COMMAND_LINE") & "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"
            Details = Details & "<br>"
        End Sub

        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                UnformatedDescription = oGlobLang.TransMes(Me.Name)
            End Get
        End Property
    End Class

    Public Class Alert_Task_Budget
        Inherits Alert_Task_Process

        Private mvarUserCode As String = ""
        Private mvarUserPassword As String = ""
        Private mvarAlchemyCode As String = ""
        Public Enum BUDGET_FUNCTIONS
            IS_TRANSFER
            IS_VALIDATE
            IS_RECALC_ALL
            IS_RECALC_XL
            IS_RECALC_MS_XL
        End Enum
        Private Structure BudgetProcess
            Dim Tree_Node_Key As String
            Dim Budget_Function As BUDGET_FUNCTIONS
        End Structure

        Private Structure BudgetProcesses
            Dim Count As Long
            Dim Max As Long
            Dim Procs() As BudgetProcess
        End Structure
        Private mvarBud As BudgetProcesses
        Public Structure LsAlert_Budget_Products
            Dim Count As Integer
            Dim Code() As String
            Dim Description() As String
        End Structure
        Public Sub New()
            MyBase.New("@BGT_CAPTION1", "Images/CommandLine.gif", Alert_Task_Process.ProcessTypes.Is_Budget)
        End Sub

        Public Property UserCode() As String
            Get
                Return mvarUserCode
            End Get
            Set(ByVal Value As String)
                mvarUserCode = Value
            End Set
        End Property

        Public Property UserPassword() As String
            Get
                Return mvarUserPassword
            End Get
            Set(ByVal Value As String)
                mvarUserPassword = Value
            End Set
        End Property

        Public Property AlchemyCode() As String
            Get
                Return mvarAlchemyCode
            End Get
            Set(ByVal Value As String)
                mvarAlchemyCode = Value
            End Set
        End Property

        Public Sub Clear()
            mvarBud.Count = 0
            mvarBud.Max = 5
            ReDim mvarBud.Procs(5)
        End Sub

        Public Sub AddNewProcess(ByVal pTreeKey As String, ByVal pFunctionType As BUDGET_FUNCTIONS)
            If mvarBud.Count = mvarBud.Max Then
                mvarBud.Max = mvarBud.Max + 5
                ReDim Preserve mvarBud.Procs(mvarBud.Max)
            End If
            mvarBud.Count = mvarBud.Count + 1
            mvarBud.Procs(mvarBud.Count).Budget_Function = pFunctionType
            mvarBud.Procs(mvarBud.Count).Tree_Node_Key = pTreeKey
        End Sub

        Function GetProcessCount() As Integer
            GetProcessCount = mvarBud.Count
        End Function

        Function GetProcessKey(ByVal pIndex As Integer) As String
            GetProcessKey = mvarBud.Procs(pIndex).Tree_Node_Key
        End Function

        Function GetProcessFunction(ByVal pIndex As Integer) As BUDGET_FUNCTIONS
            GetProcessFunction = mvarBud.Procs(pIndex).Budget_Function
        End Function

        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            Static LoadKey As String

            MyBase.DecodeProcessScript(Code, Value)

            Select Case Code
                Case "UserCode" : mvarUserCode = Value
                Case "UserPWD" : mvarUserPassword = oLibrary.PasswordDecode("<PASSWORD_KEY>", Value)
                Case "AlcCode" : mvarAlchemyCode = Value
                Case "TreeKey" : LoadKey = Value
                Case "FunctionType" : Call AddNewProcess(LoadKey, CInt(Value))
            End Select
        End Sub

        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
            Dim ProcCount As Integer

            CurrentBuffer = CurrentBuffer & "UserCode=" & mvarUserCode & vbNewLine
            CurrentBuffer = CurrentBuffer & "UserPWD=" & oLibrary.PasswordCode("<PASSWORD_KEY>", mvarUserPassword) & vbNewLine
            CurrentBuffer = CurrentBuffer & "AlcCode=" & mvarAlchemyCode & vbNewLine
            For ProcCount = 1 To mvarBud.Count
                CurrentBuffer = CurrentBuffer & "TreeKey=" & mvarBud.Procs(ProcCount).Tree_Node_Key & vbNewLine
                CurrentBuffer = CurrentBuffer & "FunctionType=" & mvarBud.Procs(ProcCount).Budget_Function & vbNewLine
            Next ProcCount
            MyBase.AppendProcessScript(CurrentBuffer)
        End Sub

        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub


        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)

            AppendProcessCounter(ProcessCounter)
            Details = Details & "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & oGlobLang.TransMes("@BGT_CAPTION1") & "</Font><br>"
            ProcessCounter = ProcessCounter & "<br>"

            Details = Details & "<br>"
        End Sub

        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                UnformatedDescription = oGlobLang.TransMes(Me.Name)
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Description = "<Font color=" & Common.ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes(Me.Name) & "</Font>"
            End Get
        End Property
    End Class

    Public Class Alert_Task_Cache
        Inherits Alert_Task_Process

        Private _filename As String
        Private _username As String
        Private _password As String
        Private _language As Integer


        Public Sub New()
            MyBase.New("@VIS_CACHE", "Images/Delay.gif", Alert_Task_Process.ProcessTypes.Is_Cache)
        End Sub

        Public Sub New(ByVal filename As String, ByVal username As String, ByVal password As String, ByVal language As Integer)
            MyBase.New("@VIS_CACHE", "Images/Delay.gif", Alert_Task_Process.ProcessTypes.Is_Cache)
            _filename = filename
            _language = language
            _password = password
            _username = username
        End Sub

        Public Property Filename() As String
            Get
                Return _filename
            End Get
            Set(ByVal Value As String)
                _filename = Value
            End Set
        End Property

        Public Property UserName() As String
            Get
                Return _username
            End Get
            Set(ByVal Value As String)
                _username = Value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal Value As String)
                _password = Value
            End Set
        End Property

        Public Property Language() As Integer
            Get
                Return _language
            End Get
            Set(ByVal Value As Integer)
                _language = Value
            End Set
        End Property

        Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)

            CurrentBuffer = CurrentBuffer & "Filename : " & _filename & vbNewLine
            CurrentBuffer = CurrentBuffer & "UserName : " & _username & vbNewLine
            CurrentBuffer = CurrentBuffer & "Language : " & _language & vbNewLine
            MyBase.AppendProcessDebugScript(CurrentBuffer)
        End Sub

        Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)

            Dim obj As Agora.Engine.csScript
            obj = NewScript()
            obj.Add2(CurrentBuffer, "CACHE_DEFFILENAME", _filename)
            obj.Add2(CurrentBuffer, "CACHE_USERNAME", _username)
            obj.Add2(CurrentBuffer, "CACHE_PASSWORD", oLibrary.PasswordCode("<PASSWORD_KEY>", _password))
            obj.Add2(CurrentBuffer, "CACHE_LANG", _language)
            MyBase.AppendProcessScript(CurrentBuffer)

        End Sub

        Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)

            MyBase.DecodeProcessScript(Code, Value)

            Select Case Code

                Case "CACHE_DEFFILENAME"
                    _filename = Value

                Case "CACHE_USERNAME"
                    _username = Value

                Case "CACHE_PASSWORD"
                    _password = oLibrary.PasswordDecode("<PASSWORD_KEY>", Value)

                Case "CACHE_LANG"
                    _language = Value

            End Select
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                Description = "<Font color=" & Common.ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes(Me.Name) & "</Font>"
            End Get
        End Property

        Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)

            AppendProcessCounter(ProcessCounter)
            Details = Details & "<Font color = " & Common.ConvertColorToColorCode(Color.Red) & ">" & oGlobLang.TransMes("@DELAY") & "</Font><br>"
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@FILE_NAME") & "<br>"
            Details = Details & _filename & "<Br>"
            ProcessCounter = ProcessCounter & "<br>"
            Details = Details & "<br>"
        End Sub

        Public Overrides ReadOnly Property UnformatedDescription() As String
            Get
                UnformatedDescription = oGlobLang.TransMes(Me.Name)
            End Get
        End Property

    End Class

    Public Class Alert_Task_Conditions
        ' Structure to represent properties of the condition process
        Private Structure Alert_Condition_Data
            Dim UID As Double         ' Unique ID of associated condition item
            Dim Name As String        ' Name of node
            Dim State As Integer      ' New 'state' of condition
        End Structure

        ' Collection of Alert_Condition_Data's that represent changes to any associated
        ' conditional variables.
        Private Conditions() As Alert_Condition_Data
        Public Count As Integer
        Private Max As Integer

        ' Add an item to the collection
        Public Sub AddNew(ByVal Name As String, ByVal State As Integer, ByVal UID As Double)
            If Count = Max Then
                Max = Max + 5
                ReDim Preserve Conditions(Max)
            End If
            ' Add data to new condition data block
            Count = Count + 1
            Conditions(Count).Name = Name
            Conditions(Count).State = State
            Conditions(Count).UID = UID
        End Sub

        ' Clear all items from the collection
        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Conditions(5)
        End Sub

        ' Return whether an item exists in the collection - returns the index of the condition if found
        Public Function Find(ByVal UID As Double) As Integer
            Dim Item As Integer
            For Item = 1 To Count
                If Conditions(Item).UID = UID Then
                    Find = Item
                    Exit Function
                End If
            Next Item
            Find = 0
        End Function

        ' Same as above, but also verifies the Name of the item against the UID
        Public Function Find(ByVal UID As Double, ByVal Name As String) As Integer
            Dim Item As Integer
            For Item = 1 To Count
                If Conditions(Item).UID = UID And Conditions(Item).Name = Name Then
                    Find = Item
                    Exit Function
                End If
            Next Item
            Find = 0
        End Function

        ' Remove an item from the collection - items represented by the specific UID
        Public Sub Remove(ByVal UID As Double, ByVal Name As String)
            If Count = 0 Then Exit Sub
            Dim NewMax As Integer
            NewMax = Count - 1
            Dim NewConditions() As Alert_Condition_Data
            ReDim NewConditions(NewMax)

            Dim ItemCount As Integer, Item As Integer
            For Item = 1 To Count
                If Conditions(Item).UID <> UID Or Conditions(Item).Name <> Name Then
                    ItemCount = ItemCount + 1
                    NewConditions(ItemCount).Name = Conditions(Item).Name
                    NewConditions(ItemCount).State = Conditions(Item).State
                    NewConditions(ItemCount).UID = Conditions(Item).UID
                End If
            Next Item
            Conditions = NewConditions
            Count = NewMax

            Max = NewMax
        End Sub

        ' Change the state of the condition within the collection (by index)
        Public Sub ChangeState(ByVal Index As Integer, ByVal NewState As Integer)
            Conditions(Index).State = NewState
        End Sub

        ' Change the state of the condition within the collection (by UID)
        Public Sub ChangeState(ByVal UID As Double, ByVal NewState As Integer)
            Dim Index As Integer
            Index = Find(UID)
            If Index = 0 Then Exit Sub
            Conditions(Index).State = NewState
        End Sub

        ' Access property of the condition in the collection
        Public Function GetUID(ByVal Index As Integer) As Double
            GetUID = Conditions(Index).UID
        End Function

        ' Access property of the condition in the collection
        Public Function GetName(ByVal Index As Integer) As String
            GetName = Conditions(Index).Name
        End Function

        ' Access property of the condition in the collection
        Public Function GetState(ByVal Index As Integer) As Integer
            GetState = Conditions(Index).State
        End Function

        Public Sub New()
            Call Clear()
        End Sub
    End Class

End Namespace
