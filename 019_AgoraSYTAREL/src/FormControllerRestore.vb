' Manages one Restore window for this controller. Show creates it on the first call. On later
' calls it restores the window from minimized to its previous bounds, then activates it.
' FormClosed forgets the instance so the following Show creates a new one, and Abort forwards only
' when a form is held.
Imports Agora.Needle.WindowManagement

Public Class FormControllerRestore

  Private _FormInstance As Restore

  Public Sub New()
  End Sub

  Public Sub Show(ByVal Connection As TreeItemConnection)

    If _FormInstance Is Nothing Then

      ' The form is obtained for the connection's index; Connection must be non-null here, but is
      ' unused once a form is held.
      _FormInstance = Restore.GetForm(Connection.ConnectionIndex)

      _FormInstance.Show()

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' Captured before WindowState changes, so rcNormalPosition still describes the restored
        ' location and size.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As Restore

    Get

      Return _FormInstance

    End Get

  End Property

  Public Sub FormClosed()

    _FormInstance = Nothing

  End Sub

  Public Sub Abort()

    ' With no form held there is nothing to abort, so this returns quietly.
    If _FormInstance Is Nothing Then Exit Sub

    _FormInstance.Abort()

  End Sub

End Class
