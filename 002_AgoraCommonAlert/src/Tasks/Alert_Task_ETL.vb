' Describes an ETL step of an alert task by a connection, a job ID and a job description, kept as
' public fields with no checks. AppendProcessScript writes the three values as lines ahead of the
' base class lines. DecodeProcessScript passes each code to the base class before copying any of
' the three values back. Description and BuildProcessDetails show only the translated step name in
' HTML.
Namespace Tasks

Public Class Alert_Task_ETL
    Inherits Alert_Task_Process

    Public Connection As String
    Public JobID As String
    Public JobDescription As String

    Sub New()
        MyBase.New("@VIS_ETL", "Images/ETL.gif", ProcessTypes.Is_ETL)
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "<Font color=" & ConvertColorToColorCode(System.Drawing.Color.Blue) & ">" & Common.oGlobLang.TransMes(Name) & "</Font>"
        End Get
    End Property

    ''' <summary>
    ''' Adds the counter and a red heading to Details, then a break to both buffers, so each buffer
    ''' grows by the same number of lines.
    ''' </summary>
    Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
        AppendProcessCounter(ProcessCounter)
        Details = Details & "<Font color = " & ConvertColorToColorCode(System.Drawing.Color.Red) & ">" & Common.oGlobLang.TransMes("@VIS_ETL") & "</Font><br>"
        ProcessCounter = ProcessCounter & "<br>"
        Details = Details & "<br>"
    End Sub

    Public Overrides ReadOnly Property UnformatedDescription() As String
        Get
            Return Common.oGlobLang.TransMes(Name)
        End Get
    End Property

    Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)

    End Sub
    Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        CurrentBuffer = CurrentBuffer & "ETL_Connection:8=" & Connection & vbCrLf
        CurrentBuffer = CurrentBuffer & "ETL_JobID:8=" & JobID & vbCrLf
        CurrentBuffer = CurrentBuffer & "ETL_JobDesc:8=" & JobDescription & vbCrLf
        MyBase.AppendProcessScript(CurrentBuffer)
    End Sub
    ''' <summary>
    ''' Codes other than the three ETL ones fall through the Select and change nothing here.
    ''' </summary>
    Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        MyBase.DecodeProcessScript(Code, Value)
        Select Case Code
            Case "ETL_Connection" : Connection = Value
            Case "ETL_JobID" : JobID = Value
            Case "ETL_JobDesc" : JobDescription = Value
        End Select
    End Sub
End Class
End Namespace
