' Keeps a file name and a from and to date range for a date function and carries them through the
' task's script. The values go out as DATE_ lines between the base class's lines and
' AppendSuperClassData. DecodeProcessScript turns each pair back into its field, parsing the dates
' with CDate. The debug script and the descriptions show the same values for people to read.
Imports System.Drawing

Namespace Tasks.Functions
Partial Public Class FunctionDate
    Inherits Agora.Common.Alert.Tasks.Alert_Task_Function

    Private mvarFilename As String
    Private mvarFromDate As Date
    Private mvarToDate As Date

    Public Property Filename() As String
        Get
            Filename = mvarFilename
        End Get
        Set(ByVal Value As String)
            mvarFilename = Value
        End Set
    End Property

    Public Property FromDate() As Date
        Get
            FromDate = mvarFromDate
        End Get
        Set(ByVal Value As Date)
            mvarFromDate = Value
        End Set
    End Property

    Public Property ToDate() As Date
        Get
            ToDate = mvarToDate
        End Get
        Set(ByVal Value As Date)
            mvarToDate = Value
        End Set
    End Property

    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessDebugScript(CurrentBuffer)

        CurrentBuffer = CurrentBuffer & "Filename : " & Filename & vbCrLf
        CurrentBuffer = CurrentBuffer & "Date From : " & FromDate & vbCrLf
        CurrentBuffer = CurrentBuffer & "Date To : " & ToDate & vbCrLf

        AppendSuperClassDebugData(CurrentBuffer)
    End Sub

    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessScript(CurrentBuffer)

        CurrentBuffer = CurrentBuffer & "DATE_FILENAME=" & Filename & vbCrLf
        ' The & operator turns the date into text in the current culture's format, and
        ' DecodeProcessScript reads it back with CDate in that same way. A script written under
        ' one culture setting may therefore fail to parse, or parse to a different date, under
        ' another.
        CurrentBuffer = CurrentBuffer & "DATE_FROM_DATE=" & FromDate & vbCrLf
        CurrentBuffer = CurrentBuffer & "DATE_TO_DATE=" & ToDate & vbCrLf

        AppendSuperClassData(CurrentBuffer)
    End Sub

    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        MyBase.DecodeProcessScript(Code, Value)
        Select Case Code
            Case "DATE_FILENAME"
                Filename = Value
            Case "DATE_FROM_DATE"
                ' CDate throws when the text is not a date. Nothing here catches it, so the error
                ' reaches whoever is decoding the script, and the field keeps its old value.
                FromDate = CDate(Value)
            Case "DATE_TO_DATE"
                ToDate = CDate(Value)
        End Select
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            ' Color.Blue gives "#0000FF" for the label; UnformatedDescription gives the same words
            ' without the Font tag.
            Description = "<Font color=" & _
                          Common.ConvertColorToColorCode(Color.Blue) & _
                          ">" & _
                          oGlobLang.TransMes("@ALERT_FUNCTN") & _
                          "</Font> - " & _
                          oGlobLang.TransMes(Me.Name)
        End Get
    End Property

    Public Overrides ReadOnly Property UnformatedDescription() As String
        Get
            UnformatedDescription = oGlobLang.TransMes("@ALERT_FUNCTN") & " - " & oGlobLang.TransMes(Me.Name)
        End Get
    End Property
End Class
End Namespace
