' Holds a single Reminder window and passes it the list of Guids to work on. Show creates the form
' on the first call. Later calls restore it from minimized, replace its Guids and activate it.
' FormClosed clears the reference so the next Show starts over, and Abort does nothing when no
' form is held.
Imports Agora.Needle.WindowManagement

Public Class FormControllerReminders

  Private _FormInstance As Reminder

  Public Sub New()
  End Sub

  Public Sub Show(ByVal Connection As TreeItemConnection, ByVal Guids As List(Of String))

    If _FormInstance Is Nothing Then

      _FormInstance = Reminder.GetForm(Connection.ConnectionIndex)
      ' Guids is assigned before Show so the form already has its list when it first appears.
      _FormInstance.Guids = Guids
      _FormInstance.Show()

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      ' Reassigned on reuse as well, so the open form gets the latest list instead of keeping the
      ' one it was created with.
      _FormInstance.Guids = Guids
      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As Reminder

    Get

      Return _FormInstance

    End Get

  End Property

  Public Sub FormClosed()

    ' Without this reset, Show would keep reusing the closed form rather than building a new one.
    _FormInstance = Nothing

  End Sub

  Public Sub Abort()

    If _FormInstance Is Nothing Then Exit Sub

    _FormInstance.Abort()

  End Sub

End Class
