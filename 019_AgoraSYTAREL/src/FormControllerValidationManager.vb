' Manages one ValidationManager form. On the first Show it either calls the form's Automate or
' displays the form normally, depending on SytarelMain.IsAutomating. A later Show restores a
' minimized form to its saved bounds and activates it. FormClosed releases the reference and Abort
' forwards only to a held form.
Imports Agora.Needle.WindowManagement

Public Class FormControllerValidationManager

  Private _FormInstance As ValidationManager

  Public Sub Show(ByVal Connection As TreeItemConnection)

    If _FormInstance Is Nothing Then

      _FormInstance = ValidationManager.GetForm(Connection.ConnectionIndex)

      ' In automation mode the form is not shown, but the reference is kept, so later calls reuse
      ' it.
      If SytarelMain.IsAutomating Then
        _FormInstance.Automate()
      Else
        _FormInstance.Show()
      End If

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' Captured while still minimized, so rcNormalPosition gives the bounds reapplied below.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As ValidationManager

    Get

      Return _FormInstance

    End Get

  End Property

  Public Sub FormClosed()

    _FormInstance = Nothing

  End Sub

  Public Sub Abort()

    ' No held form means nothing to abort, so the call simply returns.
    If _FormInstance Is Nothing Then Exit Sub

    _FormInstance.Abort()

  End Sub

End Class
