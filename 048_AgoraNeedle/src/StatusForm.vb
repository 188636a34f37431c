Option Strict On

''' <summary>
''' Needle's guard around its message boxes: between Suspend and Resume the windows of the
''' application that stay on top (such as a status form) give up TopMost, so that a message box
''' shown meanwhile can be reached and clicked. Calls nest; the last Resume restores them.
''' </summary>
Public Class StatusForm

    Private _SuspendCount As Integer
    Private _Suspended As New List(Of Form)

    Public Sub Suspend()
        _SuspendCount += 1
        If _SuspendCount > 1 Then Exit Sub
        For Each OpenForm As Form In Application.OpenForms
            If OpenForm.TopMost AndAlso OpenForm.Visible Then
                _Suspended.Add(OpenForm)
            End If
        Next
        For Each OpenForm As Form In _Suspended
            OpenForm.TopMost = False
        Next
    End Sub

    Public Sub [Resume]()
        If _SuspendCount = 0 Then Exit Sub
        _SuspendCount -= 1
        If _SuspendCount > 0 Then Exit Sub
        For Each OpenForm As Form In _Suspended
            If Not OpenForm.IsDisposed Then OpenForm.TopMost = True
        Next
        _Suspended.Clear()
    End Sub

End Class
