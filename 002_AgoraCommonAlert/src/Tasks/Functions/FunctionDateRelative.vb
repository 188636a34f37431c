' Keeps a file name and two whole-number offsets, a from and a to, for a relative-date function,
' and moves them through the task's script as DATE_REL_ lines. DecodeProcessScript hands each pair
' to the base class first and then fills its own field, converting the offsets with CInt. The
' debug script and the descriptions show the same values for people to read.
Imports System.Drawing

Namespace Tasks.Functions
Partial Public Class FunctionDateRelative
    Inherits Agora.Common.Alert.Tasks.Alert_Task_Function

    Private mvarFilename As String
    ''' <summary>
    ''' Both offsets start at 0, so a script with no DATE_REL_OFF_ line for one of them leaves that
    ''' offset at zero.
    ''' </summary>
    Private mvarOffsetFrom As Integer
    Private mvarOffsetTo As Integer

    Public Property Filename() As String
        Get
            Filename = mvarFilename
        End Get
        Set(ByVal Value As String)
            mvarFilename = Value
        End Set
    End Property

    Public Property OffsetFrom() As Integer
        Get
            OffsetFrom = mvarOffsetFrom
        End Get
        Set(ByVal Value As Integer)
            mvarOffsetFrom = Value
        End Set
    End Property

    Public Property OffsetTo() As Integer
        Get
            OffsetTo = mvarOffsetTo
        End Get
        Set(ByVal Value As Integer)
            mvarOffsetTo = Value
        End Set
    End Property

    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessDebugScript(CurrentBuffer)

        CurrentBuffer = CurrentBuffer & "Filename : " & Filename & vbCrLf
        CurrentBuffer = CurrentBuffer & "Offset From : " & mvarOffsetFrom & vbCrLf
        CurrentBuffer = CurrentBuffer & "Offset To : " & mvarOffsetTo & vbCrLf

        AppendSuperClassDebugData(CurrentBuffer)
    End Sub

    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        MyBase.AppendProcessScript(CurrentBuffer)

        CurrentBuffer = CurrentBuffer & "DATE_REL_FILENAME=" & Filename & vbCrLf
        ' An Integer is written as plain digits, with a leading minus when negative. For example,
        ' -3 becomes "DATE_REL_OFF_FROM=-3", which CInt reads back as -3.
        CurrentBuffer = CurrentBuffer & "DATE_REL_OFF_FROM=" & mvarOffsetFrom & vbCrLf
        CurrentBuffer = CurrentBuffer & "DATE_REL_OFF_TO=" & mvarOffsetTo & vbCrLf

        AppendSuperClassData(CurrentBuffer)
    End Sub

    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        MyBase.DecodeProcessScript(Code, Value)

        Select Case Code
            Case "DATE_REL_FILENAME"
                Filename = Value
            Case "DATE_REL_OFF_FROM"
                ' CInt rounds a fraction to the nearest even whole number, so "2.5" gives 2. It
                ' throws on text that is not a number or that lies outside the Integer range, and
                ' nothing here catches that.
                mvarOffsetFrom = CInt(Value)
            Case "DATE_REL_OFF_TO"
                mvarOffsetTo = CInt(Value)
        End Select
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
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
