' Holds the source and destination file names of a copy function in an alert task and moves them
' in and out of the task's script. AppendProcessScript writes them as FILECOPY_ lines after the
' base class's own lines and before AppendSuperClassData. DecodeProcessScript reads each code and
' value pair back into the matching field. The debug script shows the same two names in readable
' form, and the descriptions give the translated function label and name.
Imports System.Drawing

Namespace Tasks.Functions
Partial Public Class FunctionCopy
    Inherits Agora.Common.Alert.Tasks.Alert_Task_Function

    Private mvarFileName_Source As String
    Private mvarFileName_Dest As String

    Public Property Source_Filename() As String
        Get
            Source_Filename = mvarFileName_Source
        End Get
        Set(ByVal Value As String)
            mvarFileName_Source = Value
        End Set
    End Property

    Public Property Destination_Filename() As String
        Get
            Destination_Filename = mvarFileName_Dest
        End Get
        Set(ByVal Value As String)
            mvarFileName_Dest = Value
        End Set
    End Property

    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessDebugScript(CurrentBuffer)

        CurrentBuffer = CurrentBuffer & "Source Filename : " & mvarFileName_Source & vbCrLf
        CurrentBuffer = CurrentBuffer & "Destination Filename : " & mvarFileName_Dest & vbCrLf

        AppendSuperClassDebugData(CurrentBuffer)
    End Sub

    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessScript(CurrentBuffer)

        ' Each name goes in as it stands, so a name holding a line break would split the entry and
        ' would not come back whole through DecodeProcessScript.
        CurrentBuffer = CurrentBuffer & "FILECOPY_SOURCE_FILENAME=" & mvarFileName_Source & vbCrLf
        CurrentBuffer = CurrentBuffer & "FILECOPY_DEST_FILENAME=" & mvarFileName_Dest & vbCrLf

        AppendSuperClassData(CurrentBuffer)
    End Sub

    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        ' The base class sees every pair first. Only the two FILECOPY_ codes then touch this
        ' class's fields, and any other code leaves them unchanged.
        MyBase.DecodeProcessScript(Code, Value)
        Select Case Code
            Case "FILECOPY_SOURCE_FILENAME"
                mvarFileName_Source = Value
            Case "FILECOPY_DEST_FILENAME"
                mvarFileName_Dest = Value
        End Select
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            ' Color.Blue gives "#0000FF", so the translated function label shows as blue HTML text
            ' ahead of the translated name.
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
