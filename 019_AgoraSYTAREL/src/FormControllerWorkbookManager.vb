' Opens a WorkbookManager form in one of two modes. When Guids is supplied, any held form is
' aborted and a new modal form is built for that list. Otherwise the single modeless instance is
' created or reactivated, and its IsNew flag and BudgetGroupGuid are refreshed each time.
' IsEditCurrent then optionally starts editing. FormClosed and Abort manage the held reference.
Imports Agora.Needle.WindowManagement

Public Class FormControllerWorkbookManager

  Private _FormInstance As WorkbookManager

  Public Sub Show(ByVal Connection As TreeItemConnection _
                  , Optional ByVal IsEditCurrent As Boolean = False _
                  , Optional ByVal IsNew As Boolean = False _
                  , Optional ByVal ObjectGuid As String = "" _
                  , Optional ByVal Guids As List(Of String) = Nothing)

    ' Any non-null list selects the modal path, even an empty list.
    If Guids IsNot Nothing Then
      If _FormInstance IsNot Nothing Then
        ' The previous form is aborted before the field is replaced, so two forms are not both
        ' tracked by one reference.
        _FormInstance.Abort()
      End If

      _FormInstance = WorkbookManager.GetForm(Connection.ConnectionIndex)
      _FormInstance.Guids = Guids
      _FormInstance.BudgetGroupGuid = ObjectGuid

      ' ShowDialog blocks until the dialog closes, and _FormInstance keeps pointing at it
      ' afterwards.
      _FormInstance.ShowDialog()

      ' Returns before the IsNew and IsEditCurrent handling below, so those arguments do not
      ' affect this path.
      Exit Sub
    End If

    If _FormInstance Is Nothing Then

      _FormInstance = WorkbookManager.GetForm(Connection.ConnectionIndex)

      _FormInstance.IsNew = IsNew
      _FormInstance.BudgetGroupGuid = ObjectGuid

      _FormInstance.Show()

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      ' Reassigned on reuse; omitted optional arguments overwrite the earlier values with the
      ' parameter defaults.
      _FormInstance.IsNew = IsNew
      _FormInstance.BudgetGroupGuid = ObjectGuid

      _FormInstance.Activate()

    End If

    If IsEditCurrent Then 'This will take effect regardless of if the Form is being activated
      _FormInstance.EditCurrent()
    End If

  End Sub

  Public ReadOnly Property Form() As WorkbookManager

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
