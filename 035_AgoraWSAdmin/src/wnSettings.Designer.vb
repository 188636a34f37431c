<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wnSettings))
        Me.cmCancel = New System.Windows.Forms.Button
        Me.cmApply = New System.Windows.Forms.Button
        Me.TxMaxThreads = New System.Windows.Forms.TextBox
        Me.TxMinThreads = New System.Windows.Forms.TextBox
        Me.LbMaxThreads = New System.Windows.Forms.Label
        Me.LbMinThreads = New System.Windows.Forms.Label
        Me.LbTimeoutMinutes = New System.Windows.Forms.Label
        Me.TxTimeout = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmCancel
        '
        Me.cmCancel.Location = New System.Drawing.Point(163, 184)
        Me.cmCancel.Name = "cmCancel"
        Me.cmCancel.Size = New System.Drawing.Size(115, 24)
        Me.cmCancel.TabIndex = 0
        Me.cmCancel.Text = "&Cancel"
        Me.cmCancel.UseVisualStyleBackColor = True
        '
        'cmApply
        '
        Me.cmApply.Location = New System.Drawing.Point(27, 184)
        Me.cmApply.Name = "cmApply"
        Me.cmApply.Size = New System.Drawing.Size(119, 23)
        Me.cmApply.TabIndex = 1
        Me.cmApply.Text = "&Apply"
        Me.cmApply.UseVisualStyleBackColor = True
        '
        'TxMaxThreads
        '
        Me.TxMaxThreads.Location = New System.Drawing.Point(40, 34)
        Me.TxMaxThreads.Name = "TxMaxThreads"
        Me.TxMaxThreads.Size = New System.Drawing.Size(65, 20)
        Me.TxMaxThreads.TabIndex = 2
        '
        'TxMinThreads
        '
        Me.TxMinThreads.Location = New System.Drawing.Point(40, 88)
        Me.TxMinThreads.Name = "TxMinThreads"
        Me.TxMinThreads.Size = New System.Drawing.Size(65, 20)
        Me.TxMinThreads.TabIndex = 3
        '
        'LbMaxThreads
        '
        Me.LbMaxThreads.AutoSize = True
        Me.LbMaxThreads.Location = New System.Drawing.Point(37, 18)
        Me.LbMaxThreads.Name = "LbMaxThreads"
        Me.LbMaxThreads.Size = New System.Drawing.Size(69, 13)
        Me.LbMaxThreads.TabIndex = 4
        Me.LbMaxThreads.Text = "Max Threads"
        '
        'LbMinThreads
        '
        Me.LbMinThreads.AutoSize = True
        Me.LbMinThreads.Location = New System.Drawing.Point(37, 72)
        Me.LbMinThreads.Name = "LbMinThreads"
        Me.LbMinThreads.Size = New System.Drawing.Size(66, 13)
        Me.LbMinThreads.TabIndex = 5
        Me.LbMinThreads.Text = "Min Threads"
        '
        'LbTimeoutMinutes
        '
        Me.LbTimeoutMinutes.AutoSize = True
        Me.LbTimeoutMinutes.Location = New System.Drawing.Point(37, 126)
        Me.LbTimeoutMinutes.Name = "LbTimeoutMinutes"
        Me.LbTimeoutMinutes.Size = New System.Drawing.Size(172, 13)
        Me.LbTimeoutMinutes.TabIndex = 7
        Me.LbTimeoutMinutes.Text = "Default Session Timeout in minutes"
        '
        'TxTimeout
        '
        Me.TxTimeout.Location = New System.Drawing.Point(40, 142)
        Me.TxTimeout.Name = "TxTimeout"
        Me.TxTimeout.Size = New System.Drawing.Size(65, 20)
        Me.TxTimeout.TabIndex = 6
        '
        'wnSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(290, 220)
        Me.Controls.Add(Me.LbTimeoutMinutes)
        Me.Controls.Add(Me.TxTimeout)
        Me.Controls.Add(Me.LbMinThreads)
        Me.Controls.Add(Me.LbMaxThreads)
        Me.Controls.Add(Me.TxMinThreads)
        Me.Controls.Add(Me.TxMaxThreads)
        Me.Controls.Add(Me.cmApply)
        Me.Controls.Add(Me.cmCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "wnSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmCancel As System.Windows.Forms.Button
    Friend WithEvents cmApply As System.Windows.Forms.Button
    Friend WithEvents TxMaxThreads As System.Windows.Forms.TextBox
    Friend WithEvents TxMinThreads As System.Windows.Forms.TextBox
    Friend WithEvents LbMaxThreads As System.Windows.Forms.Label
    Friend WithEvents LbMinThreads As System.Windows.Forms.Label
    Friend WithEvents LbTimeoutMinutes As System.Windows.Forms.Label
    Friend WithEvents TxTimeout As System.Windows.Forms.TextBox
End Class
