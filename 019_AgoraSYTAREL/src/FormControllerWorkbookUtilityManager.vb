' Shows one WorkbookUtilityManager form set to a chosen utility style. On creation the style is
' assigned first, and then either the form's automation runs or the form is shown, according to
' SytarelMain.IsAutomating. On reuse, a minimized window is restored to its saved bounds and gets
' the new style before activation. FormClosed and Abort manage the held reference.
Imports Agora.Needle.WindowManagement
Imports System.Windows.Forms

Public Class FormControllerWorkbookUtilityManager

  Private _FormInstance As WorkbookUtilityManager

  Public Sub Show(ByVal Connection As TreeItemConnection _
                  , ByVal DefaultWorkbookUtilityStyle As WorkbookUtilityStyle)

    If _FormInstance Is Nothing Then

      _FormInstance = WorkbookUtilityManager.GetForm(Connection.ConnectionIndex)

      ' The style is assigned before Automate or Show, so either path starts in the requested
      ' style.
      _FormInstance.UtilityStyle = DefaultWorkbookUtilityStyle

      If SytarelMain.IsAutomating Then
        _FormInstance.Automate()
      Else
        _FormInstance.Show()
      End If

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' Read while still minimized, so rcNormalPosition holds the bounds to put back.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      ' Reassigned on reuse, so an open form switches to the style from the latest call.
      _FormInstance.UtilityStyle = DefaultWorkbookUtilityStyle
      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As WorkbookUtilityManager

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
