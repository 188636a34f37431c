' AlertScheduleInfo sends a database request for one task's schedule to a configured computer and
' port, and parses the reply into ScheduleData entries. Set ID and Computer before calling
' getSchedule. The reply is read as code/value pairs: T, S and M values are held until a UID code
' arrives, which emits one entry. ScheduleData entries order by time.
Imports Agora.Engine
Namespace TaskManager
    '''<summary>
    '''Class to handle getting schedule information
    '''</summary>
    Public Class AlertScheduleInfo
        Dim _id As Long
        '''<value>Set TaskID of Task to look at</value>
        Public WriteOnly Property ID() As Long
            Set(ByVal value As Long)
                _id = value
            End Set
        End Property
        Dim _computer As String
        '''<value>Set the computer to request data from</value>
        Public WriteOnly Property Computer() As String
            Set(ByVal value As String)
                _computer = value
            End Set
        End Property
        Dim _port As Long = AlertRequest.DEFAULT_PORT
        '''<value>Set the port of the computer to access</value>
        Public WriteOnly Property Port() As Long
            Set(ByVal value As Long)
                _port = value
            End Set
        End Property
        ''' <summary>
        ''' Zero and positive values are pending, success or in-progress states; negative values are
        ''' failure states.
        ''' </summary>
        Public Enum StatType
            Is_Pending = 0
            Is_OK = 1
            Is_Waiting = 2
            Is_Executing = 3
            Is_Failed = -1
            Is_Dep_Failed = -2
            Is_Timed_Out = -9
        End Enum
        Public Function getSchedule() As Collections.Generic.List(Of ScheduleData)
            Dim Asker As New AlertRequest(RequestTypes.Database)
            Asker.ComputerName = _computer
            Asker.Port = _port
            Dim request, response, msg As String
            Dim t As Date
            Dim s As Int64
            Dim u As Decimal
            request = ""
            response = ""
            Dim ls As Agora.Engine.csScript = NewScript()
            ls.Add2(request, "TaskID", _id)
            ls.Add2(request, "Index", 0)
            ls.Add2(request, "Max", 30)
            Asker.Add("Request Schedule List EXE", Common.Convert_TextToSafe(request))
            Dim response_str As String = Common.SendRequest(Asker)
            ls.Start(response_str, False)
            msg = ""
            Dim s_list As New Collections.Generic.List(Of ScheduleData)
            s_list.Clear()
            ' Held values carry over between entries: a reply of T,S,M,UID,T,UID gives two
            ' entries, the second reusing the first entry's S and M.
            While Not ls.EOF()
                Select Case ls.Code
                    Case "T"
                        ' CDate throws if the value is not a date string, aborting the whole
                        ' parse.
                        t = CDate(ls.Value)
                    Case "S"
                        s = CLng(ls.Value)
                    Case "M"
                        msg = CStr(ls.Value)
                    Case "UID"
                        u = CDec(ls.Value)
                        ' Only a UID code creates an entry, so trailing T, S or M codes without a
                        ' following UID are dropped.
                        s_list.Add(New ScheduleData(t, s, msg, u))
                End Select
                ls.MoveNext()
            End While
            Return s_list
        End Function
    End Class
    Public Class ScheduleData
        Implements IComparable(Of ScheduleData)


        Public t As Date
        Public s As AlertScheduleInfo.StatType
        Public m As String = ""
        Public UID As Decimal
        Public Sub New(ByVal t As Date, ByVal s As Int64, ByVal m As String, ByVal UID As Decimal)
            Me.t = t
            ' The cast does not check the value, so an S of 5 becomes an unnamed StatType value.
            Me.s = CType(s, AlertScheduleInfo.StatType)
            Me.m = m
            Me.UID = UID
        End Sub
        Public Function CompareTo(ByVal other As ScheduleData) As Integer Implements IComparable(Of ScheduleData).CompareTo
            ' Ordering uses only t, so List.Sort puts the earliest entry first and treats equal
            ' times as equal.
            Return Me.t.CompareTo(other.t)
        End Function
    End Class
End Namespace
