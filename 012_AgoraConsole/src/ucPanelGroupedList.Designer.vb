Partial Class ucPanelGroupedList
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents pnlMain As System.Windows.Forms.Panel
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.pnlMain = New System.Windows.Forms.Panel()
    Me.SuspendLayout()
    '
    'pnlMain
    '
    Me.pnlMain.AutoScroll = True
    Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlMain.Location = New System.Drawing.Point(0, 0)
    Me.pnlMain.Name = "pnlMain"
    Me.pnlMain.Size = New System.Drawing.Size(368, 312)
    Me.pnlMain.TabIndex = 0
    '
    'ucPanelGroupedList
    '
    Me.Controls.Add(Me.pnlMain)
    Me.Name = "ucPanelGroupedList"
    Me.Size = New System.Drawing.Size(368, 312)
    Me.ResumeLayout(False)

  End Sub

End Class
