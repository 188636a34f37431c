Public Class ucPanelHeaderTwoPosition
  Inherits System.Windows.Forms.UserControl

  Public Sub New()
    MyBase.New()

    'pure Design
    'Diese Methode ist für den Windows Form-Designer erforderlich.
    'Das Design-Tool für Windows Form erfordert diesen Aufruf.
    InitializeComponent()

    'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
  End Sub

  Public Sub Add(ByVal Item As System.Windows.Forms.Control, Optional ByVal OffsetY As Integer = 0)
    ' Items stack downward in pnlMain. The first one goes at Top 0, each later one below the last
    ' added.
    If pnlMain.Controls.Count = 0 Then
      Item.Top = 0
    Else
      Dim prevControl As System.Windows.Forms.Control = pnlMain.Controls(pnlMain.Controls.Count - 1)
      Item.Top = prevControl.Top + prevControl.Height + OffsetY
    End If

    pnlMain.Controls.Add(Item)
  End Sub

  Public Overrides Sub Refresh()
    MyBase.Refresh()

    ' Keeps an 8 px right margin even after AutoSize changes the width. Example: width 280, label
    ' 34 gives Left 238.
    Me.lblHeaderRight.Left = Me.Width - Me.lblHeaderRight.Width - 8
  End Sub
End Class
