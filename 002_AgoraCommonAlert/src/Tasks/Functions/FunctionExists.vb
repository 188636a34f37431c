' Keeps the file name for an exists function and moves it through the task's script under the
' FILEEXISTS_FILENAME code. DecodeProcessScript passes every pair to the base class and then takes
' that one code for itself. The debug script and both descriptions show the name and the
' translated label.
Imports System.Drawing

Namespace Tasks.Functions
Partial Public Class FunctionExists
    Inherits Agora.Common.Alert.Tasks.Alert_Task_Function

    Private mvarFileName As String

    Public Property Filename() As String
        Get
            Filename = mvarFileName
        End Get
        Set(ByVal Value As String)
            mvarFileName = Value
        End Set
    End Property

    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessDebugScript(CurrentBuffer)

        CurrentBuffer = CurrentBuffer & "FileName = " & mvarFileName & vbCrLf

        AppendSuperClassDebugData(CurrentBuffer)
    End Sub

    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessScript(CurrentBuffer)

        ' The line sits between the base class's lines and AppendSuperClassData's. The name is not
        ' escaped, so it must hold no line break to come back whole.
        CurrentBuffer = CurrentBuffer & "FILEEXISTS_FILENAME=" & mvarFileName & vbCrLf

        AppendSuperClassData(CurrentBuffer)
    End Sub

    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        MyBase.DecodeProcessScript(Code, Value)
        ' A pair with any other code is left to the base class, and this field stays as it was.
        Select Case Code
            Case "FILEEXISTS_FILENAME"
                mvarFileName = Value
        End Select
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            ' The label is wrapped in a Font tag coloured "#0000FF"; UnformatedDescription is the
            ' plain-text twin.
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
