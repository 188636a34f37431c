' Opens one StatusCodeManager window, either modeless or as a modal dialog, with a preselected
' Guid. The choice and the Guid are applied only when the form is first created. A form that is
' already held is restored from minimized and activated. FormClosed clears the reference and Abort
' passes through to a held form.
Imports Agora.Needle.WindowManagement

Public Class FormControllerStatusCodeManager

  Private _FormInstance As StatusCodeManager

  Public Sub Show(ByVal Connection As TreeItemConnection _
                 , ByVal SelectedGuid As String _
                 , ByVal IsShowDialog As Boolean)

    If _FormInstance Is Nothing Then

      _FormInstance = StatusCodeManager.GetForm(Connection.ConnectionIndex)

      ' DefaultGuid is set only here, so when the form is already open, the SelectedGuid and
      ' IsShowDialog arguments do not reach it.
      _FormInstance.DefaultGuid = SelectedGuid

      If IsShowDialog Then
        ' ShowDialog blocks until the form closes, so Show returns only after the user is done;
        ' Show on the else branch returns at once.
        _FormInstance.ShowDialog()
      Else
        _FormInstance.Show()
      End If


    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' Read while still minimized, so rcNormalPosition gives the normal bounds that are
        ' reapplied below.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As StatusCodeManager

    Get

      Return _FormInstance

    End Get

  End Property

  Public Sub FormClosed()

    _FormInstance = Nothing

  End Sub

  Public Sub Abort()

    If _FormInstance Is Nothing Then Exit Sub

    _FormInstance.Abort()

  End Sub

End Class
