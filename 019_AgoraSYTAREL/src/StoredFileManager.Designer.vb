<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StoredFileManager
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StoredFileManager))
        Me.txtBudgetGroup = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.cmdAssistBudgetGroup = New System.Windows.Forms.Button
        Me.lblBudgetGroup = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.cmdAssistName = New System.Windows.Forms.Button
        Me.cmdAction = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.rcsRecordIndex = New Agora.Needle.RecordSelector
        Me.lblFileType = New System.Windows.Forms.Label
        Me.picFileType = New System.Windows.Forms.PictureBox
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.lblFileTypeDescription = New System.Windows.Forms.Label
        CType(Me.picFileType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtBudgetGroup
        '
        Me.txtBudgetGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBudgetGroup.Location = New System.Drawing.Point(136, 40)
        Me.txtBudgetGroup.Name = "txtBudgetGroup"
        Me.txtBudgetGroup.Size = New System.Drawing.Size(304, 20)
        Me.txtBudgetGroup.TabIndex = 4
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(136, 8)
        Me.txtName.MaxLength = 40
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(304, 20)
        Me.txtName.TabIndex = 1
        '
        'cmdAssistBudgetGroup
        '
        Me.cmdAssistBudgetGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistBudgetGroup.Location = New System.Drawing.Point(448, 40)
        Me.cmdAssistBudgetGroup.Name = "cmdAssistBudgetGroup"
        Me.cmdAssistBudgetGroup.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistBudgetGroup.TabIndex = 5
        Me.cmdAssistBudgetGroup.Text = "..."
        '
        'lblBudgetGroup
        '
        Me.lblBudgetGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBudgetGroup.Location = New System.Drawing.Point(8, 40)
        Me.lblBudgetGroup.Name = "lblBudgetGroup"
        Me.lblBudgetGroup.Size = New System.Drawing.Size(120, 20)
        Me.lblBudgetGroup.TabIndex = 3
        Me.lblBudgetGroup.Tag = "@BGT_CCENTRE"
        Me.lblBudgetGroup.Text = "Budget Group"
        Me.lblBudgetGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'cmdAssistName
        '
        Me.cmdAssistName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistName.Location = New System.Drawing.Point(448, 8)
        Me.cmdAssistName.Name = "cmdAssistName"
        Me.cmdAssistName.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistName.TabIndex = 2
        Me.cmdAssistName.Text = "..."
        '
        'cmdAction
        '
        Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
        Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAction.Location = New System.Drawing.Point(296, 101)
        Me.cmdAction.Name = "cmdAction"
        Me.cmdAction.Size = New System.Drawing.Size(88, 32)
        Me.cmdAction.TabIndex = 9
        Me.cmdAction.Text = "&Action"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(392, 101)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "Close"
        '
        'rcsRecordIndex
        '
        Me.rcsRecordIndex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.rcsRecordIndex.Location = New System.Drawing.Point(8, 105)
        Me.rcsRecordIndex.Name = "rcsRecordIndex"
        Me.rcsRecordIndex.RecordCount = 0
        Me.rcsRecordIndex.RecordCurrent = 1
        Me.rcsRecordIndex.Size = New System.Drawing.Size(340, 23)
        Me.rcsRecordIndex.TabIndex = 8
        '
        'lblFileType
        '
        Me.lblFileType.Location = New System.Drawing.Point(8, 71)
        Me.lblFileType.Name = "lblFileType"
        Me.lblFileType.Size = New System.Drawing.Size(120, 20)
        Me.lblFileType.TabIndex = 6
        Me.lblFileType.Tag = "@FILETYPE"
        Me.lblFileType.Text = "File Type"
        Me.lblFileType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picFileType
        '
        Me.picFileType.Location = New System.Drawing.Point(136, 72)
        Me.picFileType.Name = "picFileType"
        Me.picFileType.Size = New System.Drawing.Size(16, 16)
        Me.picFileType.TabIndex = 29
        Me.picFileType.TabStop = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'lblFileTypeDescription
        '
        Me.lblFileTypeDescription.AutoSize = True
        Me.lblFileTypeDescription.Location = New System.Drawing.Point(158, 72)
        Me.lblFileTypeDescription.Name = "lblFileTypeDescription"
        Me.lblFileTypeDescription.Size = New System.Drawing.Size(106, 13)
        Me.lblFileTypeDescription.TabIndex = 7
        Me.lblFileTypeDescription.Text = "File Type Description"
        Me.lblFileTypeDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StoredFileManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 141)
        Me.Controls.Add(Me.picFileType)
        Me.Controls.Add(Me.lblFileTypeDescription)
        Me.Controls.Add(Me.lblFileType)
        Me.Controls.Add(Me.cmdAction)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.rcsRecordIndex)
        Me.Controls.Add(Me.txtBudgetGroup)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmdAssistBudgetGroup)
        Me.Controls.Add(Me.lblBudgetGroup)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.cmdAssistName)
        Me.MinimumSize = New System.Drawing.Size(496, 175)
        Me.Name = "StoredFileManager"
        Me.Text = "StoredFileManager"
        CType(Me.picFileType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBudgetGroup As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cmdAssistBudgetGroup As System.Windows.Forms.Button
    Friend WithEvents lblBudgetGroup As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents cmdAssistName As System.Windows.Forms.Button
    Friend WithEvents cmdAction As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents rcsRecordIndex As Agora.Needle.RecordSelector
    Friend WithEvents lblFileType As System.Windows.Forms.Label
    Friend WithEvents picFileType As System.Windows.Forms.PictureBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblFileTypeDescription As System.Windows.Forms.Label
End Class
