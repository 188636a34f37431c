Partial Public Class WorkbookTemplateManager

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdAction As System.Windows.Forms.Button
    Friend WithEvents rcsRecordIndex As Agora.Needle.RecordSelector
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents cmdAssistName As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WorkbookTemplateManager))
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdAction = New System.Windows.Forms.Button
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.rcsRecordIndex = New Agora.Needle.RecordSelector
        Me.cmdAssistName = New System.Windows.Forms.Button
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(408, 38)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "&Close"
        '
        'cmdAction
        '
        Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
        Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAction.Location = New System.Drawing.Point(312, 38)
        Me.cmdAction.Name = "cmdAction"
        Me.cmdAction.Size = New System.Drawing.Size(88, 32)
        Me.cmdAction.TabIndex = 4
        Me.cmdAction.Text = "&Action"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(136, 8)
        Me.txtName.MaxLength = 50
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(331, 20)
        Me.txtName.TabIndex = 1
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(8, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(120, 20)
        Me.lblName.TabIndex = 0
        Me.lblName.Tag = "@NAME"
        Me.lblName.Text = "Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'rcsRecordIndex
        '
        Me.rcsRecordIndex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rcsRecordIndex.BackColor = System.Drawing.SystemColors.Control
        Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsBrowse
        Me.rcsRecordIndex.IsAllowCommandDelete = True
        Me.rcsRecordIndex.IsAllowCommandFirst = True
        Me.rcsRecordIndex.IsAllowCommandGoto = True
        Me.rcsRecordIndex.IsAllowCommandLast = True
        Me.rcsRecordIndex.IsAllowCommandNew = True
        Me.rcsRecordIndex.IsAllowCommandNext = True
        Me.rcsRecordIndex.IsAllowCommandPrevious = True
        Me.rcsRecordIndex.IsAllowCommandSave = True
        Me.rcsRecordIndex.IsShowContextMenu = True
        Me.rcsRecordIndex.IsShowLabelRecord = False
        Me.rcsRecordIndex.IsShowLabelRecordCount = True
        Me.rcsRecordIndex.IsShowTextBoxRecord = True
        Me.rcsRecordIndex.Location = New System.Drawing.Point(8, 43)
        Me.rcsRecordIndex.Name = "rcsRecordIndex"
        Me.rcsRecordIndex.RecordCount = 0
        Me.rcsRecordIndex.RecordCurrent = 1
        Me.rcsRecordIndex.Size = New System.Drawing.Size(340, 23)
        Me.rcsRecordIndex.TabIndex = 3
        '
        'cmdAssistName
        '
        Me.cmdAssistName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistName.Location = New System.Drawing.Point(473, 7)
        Me.cmdAssistName.Name = "cmdAssistName"
        Me.cmdAssistName.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistName.TabIndex = 2
        Me.cmdAssistName.Text = "..."
        '
        'WorkbookTemplateManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(504, 79)
        Me.Controls.Add(Me.cmdAssistName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmdAction)
        Me.Controls.Add(Me.rcsRecordIndex)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.cmdClose)
        Me.MinimumSize = New System.Drawing.Size(512, 113)
        Me.Name = "WorkbookTemplateManager"
        Me.Text = "Workbook Template Manager"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
