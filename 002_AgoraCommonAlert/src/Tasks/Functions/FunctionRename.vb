' Keeps a file's current name and its new name for a rename function and carries both through the
' task's script as RENAME_ lines. AppendProcessScript puts them after the base class's lines and
' before AppendSuperClassData. DecodeProcessScript lets the base class see each pair and then sets
' the matching name. The debug script and the descriptions show the same values for people to
' read.
Imports System.Drawing

Namespace Tasks.Functions
Partial Public Class FunctionRename
    Inherits Agora.Common.Alert.Tasks.Alert_Task_Function

    Private mvarFilename As String
    Private mvarNewFilename As String

    Public Property Filename() As String
        Get
            Filename = mvarFilename
        End Get
        Set(ByVal Value As String)
            mvarFilename = Value
        End Set
    End Property

    Public Property NewFilename() As String
        Get
            NewFilename = mvarNewFilename
        End Get
        Set(ByVal Value As String)
            mvarNewFilename = Value
        End Set
    End Property

    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessDebugScript(CurrentBuffer)

        CurrentBuffer = CurrentBuffer & "Filename : " & mvarFilename & vbCrLf
        CurrentBuffer = CurrentBuffer & "New Filename : " & mvarNewFilename & vbCrLf

        AppendSuperClassDebugData(CurrentBuffer)
    End Sub

    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessScript(CurrentBuffer)

        ' Unlike the debug lines, these read through the Filename and NewFilename properties,
        ' which return the same fields. Neither name is escaped, so a line break in it would split
        ' the entry.
        CurrentBuffer = CurrentBuffer & "RENAME_FILENAME=" & Filename & vbCrLf
        CurrentBuffer = CurrentBuffer & "RENAME_NEWNAME=" & NewFilename & vbCrLf

        AppendSuperClassData(CurrentBuffer)
    End Sub

    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        MyBase.DecodeProcessScript(Code, Value)
        Select Case Code
            ' Any code other than the two RENAME_ ones leaves both names unchanged.
            Case "RENAME_FILENAME"
                Filename = Value
            Case "RENAME_NEWNAME"
                NewFilename = Value
        End Select
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            ' Color.Blue gives "#0000FF", so the translated label appears in blue before the
            ' translated name.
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
