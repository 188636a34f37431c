' Keeps at most one ReceiveFromFileSystem window for this controller. The first Show creates and
' shows it. Later calls bring the held form forward, first restoring it if it is minimized.
' FormClosed drops the reference so the next Show builds a new form, and Abort passes through to
' the form only while one is held.
Imports Agora.Needle.WindowManagement

Public Class FormControllerReceiveFromFileSystem

  Private _FormInstance As ReceiveFromFileSystem

  Public Sub New()
  End Sub

  Public Sub Show(ByVal Connection As TreeItemConnection)

    If _FormInstance Is Nothing Then

      ' Connection is only read on this creation path; when a form is already held, the argument
      ' is never touched.
      _FormInstance = ReceiveFromFileSystem.GetForm(Connection.ConnectionIndex)

      _FormInstance.Show()

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' Placement is read while the window is still minimized, so rcNormalPosition holds the
        ' bounds to restore it to.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As ReceiveFromFileSystem

    Get

      Return _FormInstance

    End Get

  End Property

  Public Sub FormClosed()

    ' Clearing the field is what lets the next Show create a form instead of trying to reactivate
    ' the closed one.
    _FormInstance = Nothing

  End Sub

  Public Sub Abort()

    If _FormInstance Is Nothing Then Exit Sub

    _FormInstance.Abort()

  End Sub

End Class
