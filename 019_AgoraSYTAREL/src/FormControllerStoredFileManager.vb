' Shows one StoredFileManager window and sets its IsNew flag and BudgetGroupGuid from the
' arguments. It does this both when creating the form and when reactivating it, so the values from
' the latest call always win. A minimized form is put back to its normal bounds before activation.
' After either branch, IsEditCurrent can switch the form into editing. FormClosed and Abort manage
' the held instance.
Imports Agora.Needle.WindowManagement

Public Class FormControllerStoredFileManager

  Private _FormInstance As StoredFileManager

  Public Sub Show(ByVal Connection As TreeItemConnection _
                 , Optional ByVal IsEditCurrent As Boolean = False _
                 , Optional ByVal IsNew As Boolean = False _
                 , Optional ByVal ObjectGuid As String = "")

    If _FormInstance Is Nothing Then

      _FormInstance = StoredFileManager.GetForm(Connection.ConnectionIndex)

      ' Both values are set before Show, so the form has them when it first loads.
      _FormInstance.IsNew = IsNew
      _FormInstance.BudgetGroupGuid = ObjectGuid

      _FormInstance.Show()

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' The placement is fetched before restoring, so the saved normal rectangle is what gets
        ' reapplied.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      ' Reassigned on reuse; a call that omits IsNew or ObjectGuid overwrites the earlier values
      ' with the parameter defaults.
      _FormInstance.IsNew = IsNew
      _FormInstance.BudgetGroupGuid = ObjectGuid

      _FormInstance.Activate()

    End If

    If IsEditCurrent Then 'This will take effect regardless of if the Form is being activated
      ' Both branches leave _FormInstance set, so this call always has a form to act on.
      _FormInstance.EditCurrent()
    End If

  End Sub

  Public ReadOnly Property Form() As StoredFileManager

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
