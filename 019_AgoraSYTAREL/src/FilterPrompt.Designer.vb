<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterPrompt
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
        Me.lblFilterStyle = New System.Windows.Forms.Label
        Me.lblFilterOperator = New System.Windows.Forms.Label
        Me.txtFilterValue = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.dtpFilterValue = New System.Windows.Forms.DateTimePicker
        Me.SuspendLayout()
        '
        'lblFilterStyle
        '
        Me.lblFilterStyle.AutoSize = True
        Me.lblFilterStyle.Location = New System.Drawing.Point(12, 9)
        Me.lblFilterStyle.Name = "lblFilterStyle"
        Me.lblFilterStyle.Size = New System.Drawing.Size(55, 13)
        Me.lblFilterStyle.TabIndex = 0
        Me.lblFilterStyle.Text = "Filter Style"
        '
        'lblFilterOperator
        '
        Me.lblFilterOperator.AutoSize = True
        Me.lblFilterOperator.Location = New System.Drawing.Point(12, 33)
        Me.lblFilterOperator.Name = "lblFilterOperator"
        Me.lblFilterOperator.Size = New System.Drawing.Size(73, 13)
        Me.lblFilterOperator.TabIndex = 0
        Me.lblFilterOperator.Text = "Filter Operator"
        '
        'txtFilterValue
        '
        Me.txtFilterValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilterValue.Location = New System.Drawing.Point(15, 57)
        Me.txtFilterValue.Name = "txtFilterValue"
        Me.txtFilterValue.Size = New System.Drawing.Size(257, 20)
        Me.txtFilterValue.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCancel.Location = New System.Drawing.Point(148, 89)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 32)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Tag = "@CANCEL&"
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdOk.Location = New System.Drawing.Point(52, 89)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(88, 32)
        Me.cmdOk.TabIndex = 7
        Me.cmdOk.Tag = "@OK&"
        Me.cmdOk.Text = "&Ok"
        '
        'dtpFilterValue
        '
        Me.dtpFilterValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpFilterValue.Location = New System.Drawing.Point(15, 57)
        Me.dtpFilterValue.Name = "dtpFilterValue"
        Me.dtpFilterValue.Size = New System.Drawing.Size(257, 20)
        Me.dtpFilterValue.TabIndex = 10
        '
        'FilterPrompt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 133)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblFilterOperator)
        Me.Controls.Add(Me.lblFilterStyle)
        Me.Controls.Add(Me.dtpFilterValue)
        Me.Controls.Add(Me.txtFilterValue)
        Me.MinimumSize = New System.Drawing.Size(292, 167)
        Me.Name = "FilterPrompt"
        Me.Text = "FilterPrompt"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFilterStyle As System.Windows.Forms.Label
    Friend WithEvents lblFilterOperator As System.Windows.Forms.Label
    Friend WithEvents txtFilterValue As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents dtpFilterValue As System.Windows.Forms.DateTimePicker
End Class
