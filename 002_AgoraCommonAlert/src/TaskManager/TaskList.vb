Imports Agora.Engine
Namespace TaskManager
    '''<summary>
    '''Class for getting a list of Tasks that a user has on a computer
    '''</summary>
    Public Class TaskList
        Dim _computer As String
        '''<value>Sets name of computer to be connected to</value>
        Public WriteOnly Property Computer() As String
            Set(ByVal value As String)
                _computer = value
            End Set
        End Property
        Dim _port As Long
        '''<value>Set port number of computer to connect to</value>
        Public WriteOnly Property Port() As Long
            Set(ByVal value As Long)
                _port = value
            End Set
        End Property
        Dim _user As String
        '''<value>Set User to be used in query</value>
        Public WriteOnly Property User() As String
            Set(ByVal value As String)
                _user = value
            End Set
        End Property
        '''<summary>
        ''' Method for getting the list of schedules that a user has access to view
        '''</summary>
        '''<returns>List of Schedules for that user</returns>
        Public Function getTaskList() As Collections.Generic.Dictionary(Of Int64, String)
            Dim TaskList As Collections.Generic.Dictionary(Of Int64, String)
            Dim TaskID As Long
            Dim desc As String
            Dim msg As New Agora.Engine.csParms
            Dim request As String
            Dim lp As Agora.Engine.csScript
            Dim Asker As New AlertRequest(RequestTypes.Database)
            Asker.ComputerName = _computer
            If _port <> 0 Then
                Asker.Port = _port
            End If
            request = ""
            ' Pads the user name with trailing spaces to 15 characters; longer names are sent in
            ' full, not truncated.
            Asker.Add("Request Task List", String.Format("{0,-15}", _user))
            Dim response As String = Common.SendRequest(Asker)
            ' Only an exact "ERROR" reply gives Nothing; any other reply yields a dictionary,
            ' possibly empty, so callers must check for both.
            If response = "ERROR" Then
                Return Nothing
            End If
            lp = NewScript()
            TaskList = New Collections.Generic.Dictionary(Of Int64, String)
            Call lp.Start(response, False)
            While Not lp.EOF()
                Select Case lp.Code
                    Case "TaskID"
                        ' TaskID carries over until the next Description; a Description before any
                        ' TaskID is stored under 0.
                        TaskID = lp.Value
                    Case "Description"
                        desc = lp.Value
                        ' A task is added only when its Description arrives; a repeated TaskID
                        ' makes Add throw.
                        TaskList.Add(TaskID, desc)
                End Select
                lp.MoveNext()
            End While
            Return TaskList
        End Function
    End Class

End Namespace
