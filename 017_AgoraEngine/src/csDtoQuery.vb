Option Strict On
Option Explicit On

<Serializable()> _
Partial Public Class csDtoQuery

    ''' <summary>
    ''' Stays Nothing until Initialize is called; New does not set it.
    ''' </summary>
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic

    Private PageControl As csDtoQueryPageControl

    '----------------
    'INITIALIZAZIONE
    Public Sub New()
        ' Created here so each instance has its own page control, even before Initialize runs.
        PageControl = New csDtoQueryPageControl
    End Sub
    ''' <summary>
    ''' Must be called after New and before anything uses Engine or Alchemy.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)
        Alchemy = pAlchemy
        Engine = pEngine
    End Sub

    '-------------------
    'XIF - qualificatori

    Public Function xif(ByVal Condition As Boolean, ByVal Value1 As Object, ByVal Value2 As Object) As Object
        If Condition Then
            Return Value1
        End If
        Return Value2
    End Function
    Public Function xif(ByVal Condition As Boolean, ByVal Value1 As String, ByVal Value2 As String) As String
        If Condition Then
            Return Value1
        End If
        Return Value2
    End Function
    Public Function xif(ByVal Condition As Boolean, ByVal Value1 As Integer, ByVal Value2 As String) As Integer
        If Condition Then
            Return Value1
        End If
        ' Value2 is converted only when Condition is False, so "7" gives 7, and text that is not a
        ' number throws only then.
        Return CInt(Value2)
    End Function

End Class
