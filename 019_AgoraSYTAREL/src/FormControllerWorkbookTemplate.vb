' Holds one WorkbookTemplateManager window. The first Show gets the form for the connection's
' index and shows it. Later calls restore the form from minimized to its previous bounds and
' activate it. FormClosed clears the reference so a new form is built next time, and Abort is
' passed on only while a form is held.
Imports Agora.Needle.WindowManagement

Public Class FormControllerWorkbookTemplate

  Private _FormInstance As WorkbookTemplateManager

  Public Sub Show(ByVal Connection As TreeItemConnection)

    If _FormInstance Is Nothing Then

      _FormInstance = WorkbookTemplateManager.GetForm(Connection.ConnectionIndex)

      _FormInstance.Show()

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' Fetched before leaving the minimized state, so the normal rectangle is still the one to
        ' restore.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As WorkbookTemplateManager

    Get

      Return _FormInstance

    End Get

  End Property

  Public Sub FormClosed()

    _FormInstance = Nothing

  End Sub

  Public Sub Abort()

    ' Without a held form there is nothing to abort.
    If _FormInstance Is Nothing Then Exit Sub

    _FormInstance.Abort()

  End Sub

End Class
