Partial Class ucPanelList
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
  Public WithEvents lvItems As System.Windows.Forms.ListView
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.lvItems = New System.Windows.Forms.ListView()
    Me.SuspendLayout()
    '
    'lvItems
    '
    Me.lvItems.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lvItems.HideSelection = False
    Me.lvItems.Location = New System.Drawing.Point(0, 0)
    Me.lvItems.MultiSelect = False
    Me.lvItems.Name = "lvItems"
    Me.lvItems.Size = New System.Drawing.Size(368, 312)
    Me.lvItems.TabIndex = 0
    '
    'ucPanelList
    '
    Me.Controls.Add(Me.lvItems)
    Me.Name = "ucPanelList"
    Me.Size = New System.Drawing.Size(368, 312)
    Me.ResumeLayout(False)

  End Sub

End Class
