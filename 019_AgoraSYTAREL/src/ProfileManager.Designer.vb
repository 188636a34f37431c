Partial Class ProfileManager
	Inherits System.Windows.Forms.Form

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then If Not (components Is Nothing) Then components.Dispose()
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	' NOTE: The following procedure is required by the Windows Form Designer
	' It can be modified using the Windows Form Designer.  
	' Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProfileManager))
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.cmdAction = New System.Windows.Forms.Button()
		Me.txtName = New System.Windows.Forms.TextBox()
		Me.cmdAssistName = New System.Windows.Forms.Button()
		Me.lblName = New System.Windows.Forms.Label()
		Me.cboSuperField = New System.Windows.Forms.ComboBox()
		Me.txtSuperfield = New System.Windows.Forms.TextBox()
		Me.cmdAssistSuperField = New System.Windows.Forms.Button()
		Me.txtTransferName = New System.Windows.Forms.TextBox()
		Me.cmdAssistTransferName = New System.Windows.Forms.Button()
		Me.lblTransferName = New System.Windows.Forms.Label()
		Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.rcsRecordIndex = New Agora.Needle.RecordSelector()
		Me.pnlFentenoItems = New System.Windows.Forms.Panel()
		Me.txtTemplate = New System.Windows.Forms.TextBox()
		Me.cmdAssistTemplate = New System.Windows.Forms.Button()
		Me.lblTemplate = New System.Windows.Forms.Label()
		Me.tbcMain = New System.Windows.Forms.TabControl()
		Me.tbpAdditionalItems = New System.Windows.Forms.TabPage()
		Me.tbpDefault = New System.Windows.Forms.TabPage()
		CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tbcMain.SuspendLayout()
		Me.tbpAdditionalItems.SuspendLayout()
		Me.tbpDefault.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.Location = New System.Drawing.Point(386, 200)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(88, 32)
		Me.cmdClose.TabIndex = 9
		Me.cmdClose.Tag = "@CLOSE&"
		Me.cmdClose.Text = "Close"
		'
		'cmdAction
		'
		Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
		Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.cmdAction.Location = New System.Drawing.Point(290, 200)
		Me.cmdAction.Name = "cmdAction"
		Me.cmdAction.Size = New System.Drawing.Size(88, 32)
		Me.cmdAction.TabIndex = 8
		Me.cmdAction.Text = "&Action"
		'
		'txtName
		'
		Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtName.Location = New System.Drawing.Point(136, 8)
		Me.txtName.MaxLength = 40
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(306, 20)
		Me.txtName.TabIndex = 1
		'
		'cmdAssistName
		'
		Me.cmdAssistName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistName.Enabled = False
		Me.cmdAssistName.Location = New System.Drawing.Point(450, 8)
		Me.cmdAssistName.Name = "cmdAssistName"
		Me.cmdAssistName.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistName.TabIndex = 2
		Me.cmdAssistName.Text = "..."
		Me.cmdAssistName.Visible = False
		'
		'lblName
		'
		Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblName.Location = New System.Drawing.Point(8, 8)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(100, 20)
		Me.lblName.TabIndex = 0
		Me.lblName.Tag = "@NAME"
		Me.lblName.Text = "Name"
		Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'cboSuperField
		'
		Me.cboSuperField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboSuperField.Location = New System.Drawing.Point(8, 37)
		Me.cboSuperField.Name = "cboSuperField"
		Me.cboSuperField.Size = New System.Drawing.Size(208, 21)
		Me.cboSuperField.TabIndex = 3
		Me.cboSuperField.Text = "Superfield"
		'
		'txtSuperfield
		'
		Me.txtSuperfield.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtSuperfield.Location = New System.Drawing.Point(224, 37)
		Me.txtSuperfield.MaxLength = 40
		Me.txtSuperfield.Name = "txtSuperfield"
		Me.txtSuperfield.Size = New System.Drawing.Size(218, 20)
		Me.txtSuperfield.TabIndex = 4
		'
		'cmdAssistSuperField
		'
		Me.cmdAssistSuperField.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistSuperField.Location = New System.Drawing.Point(450, 37)
		Me.cmdAssistSuperField.Name = "cmdAssistSuperField"
		Me.cmdAssistSuperField.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistSuperField.TabIndex = 5
		Me.cmdAssistSuperField.Text = "..."
		'
		'txtTransferName
		'
		Me.txtTransferName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtTransferName.Location = New System.Drawing.Point(124, 38)
		Me.txtTransferName.Name = "txtTransferName"
		Me.txtTransferName.Size = New System.Drawing.Size(297, 20)
		Me.txtTransferName.TabIndex = 4
		'
		'cmdAssistTransferName
		'
		Me.cmdAssistTransferName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistTransferName.Location = New System.Drawing.Point(428, 38)
		Me.cmdAssistTransferName.Name = "cmdAssistTransferName"
		Me.cmdAssistTransferName.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistTransferName.TabIndex = 5
		Me.cmdAssistTransferName.Text = "..."
		'
		'lblTransferName
		'
		Me.lblTransferName.Location = New System.Drawing.Point(3, 39)
		Me.lblTransferName.Name = "lblTransferName"
		Me.lblTransferName.Size = New System.Drawing.Size(115, 20)
		Me.lblTransferName.TabIndex = 3
		Me.lblTransferName.Tag = "@TRANSFER_NAME"
		Me.lblTransferName.Text = "Transfer Name"
		Me.lblTransferName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'ErrorProvider1
		'
		Me.ErrorProvider1.ContainerControl = Me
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
		Me.rcsRecordIndex.Location = New System.Drawing.Point(8, 204)
		Me.rcsRecordIndex.Name = "rcsRecordIndex"
		Me.rcsRecordIndex.RecordCount = 0
		Me.rcsRecordIndex.RecordCurrent = 1
		Me.rcsRecordIndex.Size = New System.Drawing.Size(340, 23)
		Me.rcsRecordIndex.TabIndex = 7
		'
		'pnlFentenoItems
		'
		Me.pnlFentenoItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlFentenoItems.AutoScroll = True
		Me.pnlFentenoItems.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlFentenoItems.Location = New System.Drawing.Point(3, 3)
		Me.pnlFentenoItems.Name = "pnlFentenoItems"
		Me.pnlFentenoItems.Size = New System.Drawing.Size(452, 96)
		Me.pnlFentenoItems.TabIndex = 0
		'
		'txtTemplate
		'
		Me.txtTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtTemplate.Location = New System.Drawing.Point(124, 9)
		Me.txtTemplate.MaxLength = 40
		Me.txtTemplate.Name = "txtTemplate"
		Me.txtTemplate.Size = New System.Drawing.Size(297, 20)
		Me.txtTemplate.TabIndex = 1
		'
		'cmdAssistTemplate
		'
		Me.cmdAssistTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistTemplate.Location = New System.Drawing.Point(428, 9)
		Me.cmdAssistTemplate.Name = "cmdAssistTemplate"
		Me.cmdAssistTemplate.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistTemplate.TabIndex = 2
		Me.cmdAssistTemplate.Text = "..."
		'
		'lblTemplate
		'
		Me.lblTemplate.Location = New System.Drawing.Point(3, 9)
		Me.lblTemplate.Name = "lblTemplate"
		Me.lblTemplate.Size = New System.Drawing.Size(115, 20)
		Me.lblTemplate.TabIndex = 0
		Me.lblTemplate.Tag = "@WB_TMPLT"
		Me.lblTemplate.Text = "Workbook Template"
		Me.lblTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'tbcMain
		'
		Me.tbcMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbcMain.Controls.Add(Me.tbpAdditionalItems)
		Me.tbcMain.Controls.Add(Me.tbpDefault)
		Me.tbcMain.Location = New System.Drawing.Point(8, 66)
		Me.tbcMain.Name = "tbcMain"
		Me.tbcMain.SelectedIndex = 0
		Me.tbcMain.ShowToolTips = True
		Me.tbcMain.Size = New System.Drawing.Size(466, 128)
		Me.tbcMain.TabIndex = 6
		'
		'tbpAdditionalItems
		'
		Me.tbpAdditionalItems.Controls.Add(Me.pnlFentenoItems)
		Me.tbpAdditionalItems.Location = New System.Drawing.Point(4, 22)
		Me.tbpAdditionalItems.Name = "tbpAdditionalItems"
		Me.tbpAdditionalItems.Size = New System.Drawing.Size(458, 102)
		Me.tbpAdditionalItems.TabIndex = 4
		Me.tbpAdditionalItems.Tag = "@ADD_ITEMS"
		Me.tbpAdditionalItems.Text = "Additional Items"
		Me.tbpAdditionalItems.UseVisualStyleBackColor = True
		'
		'tbpDefault
		'
		Me.tbpDefault.Controls.Add(Me.cmdAssistTemplate)
		Me.tbpDefault.Controls.Add(Me.lblTemplate)
		Me.tbpDefault.Controls.Add(Me.txtTemplate)
		Me.tbpDefault.Controls.Add(Me.cmdAssistTransferName)
		Me.tbpDefault.Controls.Add(Me.lblTransferName)
		Me.tbpDefault.Controls.Add(Me.txtTransferName)
		Me.tbpDefault.Location = New System.Drawing.Point(4, 22)
		Me.tbpDefault.Name = "tbpDefault"
		Me.tbpDefault.Padding = New System.Windows.Forms.Padding(3)
		Me.tbpDefault.Size = New System.Drawing.Size(458, 102)
		Me.tbpDefault.TabIndex = 0
		Me.tbpDefault.Tag = "@DEFAULT"
		Me.tbpDefault.Text = "Default"
		Me.tbpDefault.UseVisualStyleBackColor = True
		'
		'ProfileManager
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(480, 238)
		Me.Controls.Add(Me.tbcMain)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdAction)
		Me.Controls.Add(Me.rcsRecordIndex)
		Me.Controls.Add(Me.txtSuperfield)
		Me.Controls.Add(Me.txtName)
		Me.Controls.Add(Me.cmdAssistSuperField)
		Me.Controls.Add(Me.cboSuperField)
		Me.Controls.Add(Me.cmdAssistName)
		Me.Controls.Add(Me.lblName)
		Me.MinimumSize = New System.Drawing.Size(488, 272)
		Me.Name = "ProfileManager"
		Me.Text = "Profile Manager"
		CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tbcMain.ResumeLayout(False)
		Me.tbpAdditionalItems.ResumeLayout(False)
		Me.tbpDefault.ResumeLayout(False)
		Me.tbpDefault.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Friend WithEvents txtTemplate As System.Windows.Forms.TextBox
	Friend WithEvents cmdAssistTemplate As System.Windows.Forms.Button
	Friend WithEvents lblTemplate As System.Windows.Forms.Label
	Friend WithEvents tbcMain As System.Windows.Forms.TabControl
	Friend WithEvents tbpAdditionalItems As System.Windows.Forms.TabPage
	Friend WithEvents tbpDefault As System.Windows.Forms.TabPage
	Friend WithEvents txtName As System.Windows.Forms.TextBox
	Friend WithEvents cmdAssistName As System.Windows.Forms.Button
	Friend WithEvents lblName As System.Windows.Forms.Label
	Friend WithEvents cboSuperField As System.Windows.Forms.ComboBox
	Friend WithEvents txtSuperfield As System.Windows.Forms.TextBox
	Friend WithEvents cmdAssistSuperField As System.Windows.Forms.Button
	Friend WithEvents txtTransferName As System.Windows.Forms.TextBox
	Friend WithEvents cmdAssistTransferName As System.Windows.Forms.Button
	Friend WithEvents lblTransferName As System.Windows.Forms.Label
	Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents cmdAction As System.Windows.Forms.Button
	Friend WithEvents rcsRecordIndex As Agora.Needle.RecordSelector
	Private WithEvents pnlFentenoItems As System.Windows.Forms.Panel

End Class
