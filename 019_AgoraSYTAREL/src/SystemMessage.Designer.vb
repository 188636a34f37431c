Partial Class SystemMessage
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents lblMessage As System.Windows.Forms.Label
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lblMessage = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lblMessage
		'
		Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.lblMessage.Location = New System.Drawing.Point(8, 8)
		Me.lblMessage.Name = "lblMessage"
		Me.lblMessage.Size = New System.Drawing.Size(392, 56)
		Me.lblMessage.TabIndex = 0
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.Location = New System.Drawing.Point(328, 72)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Tag = "@CLOSE&"
		Me.cmdCancel.Text = "Close"
		'
		'SystemMessage
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(416, 102)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.lblMessage)
		Me.MaximumSize = New System.Drawing.Size(424, 136)
		Me.Name = "SystemMessage"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "SystemMessage"
		Me.ResumeLayout(False)

	End Sub

End Class
