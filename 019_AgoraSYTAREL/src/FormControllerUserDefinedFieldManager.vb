' Keeps a single UserDefinedFieldManager window. The first Show gets the form for the connection's
' index and shows it. Each later call restores the window from minimized to its saved normal
' bounds and activates it. FormClosed clears the reference so the next Show recreates the form,
' and Abort reaches the form only while one exists.
Imports Agora.Needle.WindowManagement

Public Class FormControllerUserDefinedFieldManager

  Private _FormInstance As UserDefinedFieldManager

  Public Sub Show(ByVal Connection As TreeItemConnection _
                 , Optional ByVal IsEditCurrent As Boolean = False _
                 , Optional ByVal IsNew As Boolean = False)

    If _FormInstance Is Nothing Then

      ' Connection is dereferenced only on this creation path.
      _FormInstance = UserDefinedFieldManager.GetForm(Connection.ConnectionIndex)

      _FormInstance.Show()

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' Placement comes before the state change, so the rectangle is the pre-minimize position
        ' and size.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As UserDefinedFieldManager

    Get

      Return _FormInstance

    End Get

  End Property

  Public Sub FormClosed()

    ' Must run when the form closes, or Show would keep targeting the closed instance.
    _FormInstance = Nothing

  End Sub

  Public Sub Abort()

    If _FormInstance Is Nothing Then Exit Sub

    _FormInstance.Abort()

  End Sub

End Class
