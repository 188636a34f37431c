' Keeps a file name and a from and to time pair for a time function and moves them through the
' task's script. The times are held as Date values, written with DATE_ codes between the base
' class's lines and AppendSuperClassData, and parsed back with CDate in DecodeProcessScript. The
' debug script and the descriptions show the same values for people to read.
Imports System.Drawing

Namespace Tasks.Functions
Partial Public Class FunctionTime
    Inherits Agora.Common.Alert.Tasks.Alert_Task_Function

    Private mvarFilename As String
    Private mvarFromTime As Date
    Private mvarToTime As Date

    Public Property Filename() As String
        Get
            Filename = mvarFilename
        End Get
        Set(ByVal Value As String)
            mvarFilename = Value
        End Set
    End Property

    Public Property FromTime() As Date
        Get
            FromTime = mvarFromTime
        End Get
        Set(ByVal Value As Date)
            mvarFromTime = Value
        End Set
    End Property

    Public Property ToTime() As Date
        Get
            ToTime = mvarToTime
        End Get
        Set(ByVal Value As Date)
            mvarToTime = Value
        End Set
    End Property

    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessDebugScript(CurrentBuffer)

        CurrentBuffer = CurrentBuffer & "Filename = " & Filename & vbCrLf
        CurrentBuffer = CurrentBuffer & "Time From = " & FromTime & vbCrLf
        CurrentBuffer = CurrentBuffer & "Time To = " & ToTime & vbCrLf

        AppendSuperClassDebugData(CurrentBuffer)
    End Sub

    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessScript(CurrentBuffer)

        ' The file name uses the same DATE_FILENAME code that FunctionDate writes; in this class
        ' it fills Filename.
        CurrentBuffer = CurrentBuffer & "DATE_FILENAME=" & Filename & vbCrLf
        ' The & operator turns each time into text in the current culture's format, and CDate
        ' reads it back the same way. A script written and read under different culture settings
        ' may fail to parse or may give other values.
        CurrentBuffer = CurrentBuffer & "DATE_FROM_TIME=" & FromTime & vbCrLf
        CurrentBuffer = CurrentBuffer & "DATE_TO_TIME=" & ToTime & vbCrLf

        AppendSuperClassData(CurrentBuffer)
    End Sub

    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        MyBase.DecodeProcessScript(Code, Value)
        Select Case Code
            Case "DATE_FILENAME"
                Filename = Value
            Case "DATE_FROM_TIME"
                ' CDate throws on text that is not a date or time. Nothing here catches it, so the
                ' error reaches the caller decoding the script.
                FromTime = CDate(Value)
            Case "DATE_TO_TIME"
                ToTime = CDate(Value)
        End Select
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            ' The label is blue HTML ("#0000FF"); UnformatedDescription drops the tag and keeps
            ' the words.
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
