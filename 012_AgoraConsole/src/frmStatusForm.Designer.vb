Partial Class frmStatusForm
  Inherits System.Windows.Forms.Form

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub


  Friend WithEvents lblMessage As System.Windows.Forms.Label
  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.lblMessage = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'lblMessage
    '
    Me.lblMessage.BackColor = System.Drawing.SystemColors.Control
    Me.lblMessage.Location = New System.Drawing.Point(0, 0)
    Me.lblMessage.Name = "lblMessage"
    Me.lblMessage.Size = New System.Drawing.Size(160, 136)
    Me.lblMessage.TabIndex = 0
    Me.lblMessage.Text = "Message Here"
    Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'frmStatusForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(154, 136)
    Me.Controls.Add(Me.lblMessage)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.MinimumSize = New System.Drawing.Size(160, 160)
    Me.Name = "frmStatusForm"
    Me.Tag = "@STATUS"
    Me.Text = "Status Form"
    Me.ResumeLayout(False)

  End Sub

End Class
