Option Strict On
Option Explicit On

Partial Class ReceiveFromFileSystem
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then If Not (components Is Nothing) Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents cmdSelect As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents txtImportZone As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblInstruction = New System.Windows.Forms.Label()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.txtImportZone = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblInstruction
        '
        Me.lblInstruction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInstruction.Location = New System.Drawing.Point(8, 8)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(312, 32)
        Me.lblInstruction.TabIndex = 0
        Me.lblInstruction.Text = "lblInstruction"
        '
        'cmdSelect
        '
        Me.cmdSelect.Location = New System.Drawing.Point(8, 48)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(152, 23)
        Me.cmdSelect.TabIndex = 1
        Me.cmdSelect.Tag = "@WB_SELECT..."
        Me.cmdSelect.Text = "Select Workbooks..."
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(232, 80)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "Close"
        '
        'txtImportZone
        '
        Me.txtImportZone.AllowDrop = True
        Me.txtImportZone.BackColor = System.Drawing.Color.Blue
        Me.txtImportZone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImportZone.ForeColor = System.Drawing.Color.White
        Me.txtImportZone.Location = New System.Drawing.Point(168, 50)
        Me.txtImportZone.Name = "txtImportZone"
        Me.txtImportZone.ReadOnly = True
        Me.txtImportZone.Size = New System.Drawing.Size(152, 20)
        Me.txtImportZone.TabIndex = 2
        Me.txtImportZone.TabStop = False
        Me.txtImportZone.Tag = "@BGT_IMPZONE"
        Me.txtImportZone.Text = "Import Zone"
        Me.txtImportZone.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtImportZone.WordWrap = False
        '
        'ReceiveFromFileSystem
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 118)
        Me.Controls.Add(Me.txtImportZone)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.lblInstruction)
        Me.MinimumSize = New System.Drawing.Size(336, 152)
        Me.Name = "ReceiveFromFileSystem"
        Me.Text = "Receive from File System"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
