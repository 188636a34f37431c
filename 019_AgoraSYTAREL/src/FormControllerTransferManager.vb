' Holds one TransferManager form per controller. On the first Show it either runs the form's
' automation or displays it, depending on the application's automation flag. Later calls restore
' the held form from minimized and activate it. FormClosed resets the reference and Abort is a
' no-op without a form.
Imports Agora.Needle.WindowManagement
Imports System.Windows.Forms

Public Class FormControllerTransferManager

  Private _FormInstance As TransferManager

  Public Sub Show(ByVal Connection As TreeItemConnection)

    If _FormInstance Is Nothing Then

      _FormInstance = TransferManager.GetForm(Connection.ConnectionIndex)

      ' When automating, Automate runs instead of Show; the reference is still kept, so a later
      ' Show reactivates that instance.
      If SytarelMain.IsAutomating Then
        _FormInstance.Automate()
      Else
        _FormInstance.Show()
      End If

    Else

      If _FormInstance.WindowState = FormWindowState.Minimized Then

        Dim OldPlacement As New WINDOWPLACEMENT

        ' Read before WindowState becomes Normal, so rcNormalPosition still holds the bounds to
        ' restore.
        GetWindowPlacement(_FormInstance.Handle, OldPlacement)

        _FormInstance.WindowState = FormWindowState.Normal
        _FormInstance.Location = New Point(OldPlacement.rcNormalPosition.Left, OldPlacement.rcNormalPosition.Top)
        _FormInstance.Size = New Size(OldPlacement.rcNormalPosition.Width, OldPlacement.rcNormalPosition.Height)

      End If

      _FormInstance.Activate()

    End If

  End Sub

  Public ReadOnly Property Form() As TransferManager

    Get

      Return _FormInstance

    End Get

  End Property

  Public Sub FormClosed()

    _FormInstance = Nothing

  End Sub

  Public Sub Abort()

    ' Abort is forwarded only while a form is held.
    If _FormInstance Is Nothing Then Exit Sub

    _FormInstance.Abort()

  End Sub

End Class
