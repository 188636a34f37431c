<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageBoxEx
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.flpButtons = New System.Windows.Forms.FlowLayoutPanel()
    Me.lblMessage = New System.Windows.Forms.Label()
    Me.picIcon = New System.Windows.Forms.PictureBox()
    CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'flpButtons
    '
    Me.flpButtons.Location = New System.Drawing.Point(153, 82)
    Me.flpButtons.Name = "flpButtons"
    Me.flpButtons.Size = New System.Drawing.Size(200, 65)
    Me.flpButtons.TabIndex = 1
    '
    'lblMessage
    '
    Me.lblMessage.Location = New System.Drawing.Point(84, 9)
    Me.lblMessage.Name = "lblMessage"
    Me.lblMessage.Size = New System.Drawing.Size(421, 49)
    Me.lblMessage.TabIndex = 0
    Me.lblMessage.Text = "Message goes here"
    '
    'picIcon
    '
    Me.picIcon.Location = New System.Drawing.Point(12, 9)
    Me.picIcon.Name = "picIcon"
    Me.picIcon.Size = New System.Drawing.Size(43, 50)
    Me.picIcon.TabIndex = 2
    Me.picIcon.TabStop = False
    '
    'MessageBoxEx
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(517, 159)
    Me.Controls.Add(Me.picIcon)
    Me.Controls.Add(Me.lblMessage)
    Me.Controls.Add(Me.flpButtons)
    Me.DoubleBuffered = True
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "MessageBoxEx"
    Me.ShowIcon = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "MessageBoxEx"
    CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents flpButtons As System.Windows.Forms.FlowLayoutPanel
  Friend WithEvents lblMessage As System.Windows.Forms.Label
  Friend WithEvents picIcon As System.Windows.Forms.PictureBox
End Class
