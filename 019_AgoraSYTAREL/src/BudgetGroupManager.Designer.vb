Partial Class BudgetGroupManager
	Inherits System.Windows.Forms.Form

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetGroupManager))
		Me.cmdAction = New System.Windows.Forms.Button
		Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.txtName = New System.Windows.Forms.TextBox
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdAssistName = New System.Windows.Forms.Button
		Me.lblName = New System.Windows.Forms.Label
		Me.rcsRecordIndex = New Needle.RecordSelector
		Me.chkAdjustmentGroup = New System.Windows.Forms.CheckBox
		Me.grpParent = New System.Windows.Forms.GroupBox
		Me.lblParentStyle = New System.Windows.Forms.Label
		Me.cboParentStyle = New System.Windows.Forms.ComboBox
		Me.txtParentName = New System.Windows.Forms.TextBox
		Me.cmdAssistParentName = New System.Windows.Forms.Button
		Me.lblParentName = New System.Windows.Forms.Label
		Me.tbcMain = New System.Windows.Forms.TabControl
		Me.tbpDefault = New System.Windows.Forms.TabPage
		Me.dtpDateDue = New Needle.ucDateTimePicker
		Me.cmdAssistContact = New System.Windows.Forms.Button
		Me.txtDispatchFilePath = New System.Windows.Forms.TextBox
		Me.txtContact = New System.Windows.Forms.TextBox
		Me.cmdAssistDispatchFilePath = New System.Windows.Forms.Button
		Me.cmdAssistProfile = New System.Windows.Forms.Button
		Me.txtProfile = New System.Windows.Forms.TextBox
		Me.lblProfile = New System.Windows.Forms.Label
		Me.lblDateDue = New System.Windows.Forms.Label
		Me.lblContact = New System.Windows.Forms.Label
		Me.lblDispatchFilePath = New System.Windows.Forms.Label
		Me.tbpUDF = New System.Windows.Forms.TabPage
		Me.udfValues = New Agora.SYTAREL.ucUserDefinedFieldsBudgetItemValueEditor
		CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grpParent.SuspendLayout()
		Me.tbcMain.SuspendLayout()
		Me.tbpDefault.SuspendLayout()
		Me.tbpUDF.SuspendLayout()
		Me.SuspendLayout()
		Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
		Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.cmdAction.Location = New System.Drawing.Point(300, 309)
		Me.cmdAction.Name = "cmdAction"
		Me.cmdAction.Size = New System.Drawing.Size(88, 32)
		Me.cmdAction.TabIndex = 7
		Me.cmdAction.Tag = "@ACTION_APPLY &A"
		Me.cmdAction.Text = "&Action"
		Me.ErrorProvider1.ContainerControl = Me
		Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtName.Location = New System.Drawing.Point(136, 8)
		Me.txtName.MaxLength = 40
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(308, 20)
		Me.txtName.TabIndex = 1
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.Location = New System.Drawing.Point(396, 309)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(88, 32)
		Me.cmdClose.TabIndex = 8
		Me.cmdClose.Tag = "@CLOSE&"
		Me.cmdClose.Text = "Close"
		Me.cmdAssistName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistName.Location = New System.Drawing.Point(452, 8)
		Me.cmdAssistName.Name = "cmdAssistName"
		Me.cmdAssistName.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistName.TabIndex = 2
		Me.cmdAssistName.Text = "..."
		Me.cmdAssistName.Visible = False
		Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblName.Location = New System.Drawing.Point(8, 8)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(100, 20)
		Me.lblName.TabIndex = 0
		Me.lblName.Tag = "@NAME"
		Me.lblName.Text = "Name"
		Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.rcsRecordIndex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.rcsRecordIndex.BackColor = System.Drawing.SystemColors.Control
		Me.rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsBrowse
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
		Me.rcsRecordIndex.Location = New System.Drawing.Point(8, 314)
		Me.rcsRecordIndex.Name = "rcsRecordIndex"
		Me.rcsRecordIndex.RecordCount = 0
		Me.rcsRecordIndex.RecordCurrent = 1
		Me.rcsRecordIndex.Size = New System.Drawing.Size(340, 23)
		Me.rcsRecordIndex.TabIndex = 6
		Me.chkAdjustmentGroup.Enabled = False
		Me.chkAdjustmentGroup.Location = New System.Drawing.Point(136, 121)
		Me.chkAdjustmentGroup.Name = "chkAdjustmentGroup"
		Me.chkAdjustmentGroup.Size = New System.Drawing.Size(296, 24)
		Me.chkAdjustmentGroup.TabIndex = 4
		Me.chkAdjustmentGroup.Tag = "@BGT_GRP_ADJ"
		Me.chkAdjustmentGroup.Text = "Adjustment Group"
		Me.grpParent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.grpParent.Controls.Add(Me.lblParentStyle)
		Me.grpParent.Controls.Add(Me.cboParentStyle)
		Me.grpParent.Controls.Add(Me.txtParentName)
		Me.grpParent.Controls.Add(Me.cmdAssistParentName)
		Me.grpParent.Controls.Add(Me.lblParentName)
		Me.grpParent.Location = New System.Drawing.Point(8, 33)
		Me.grpParent.Name = "grpParent"
		Me.grpParent.Size = New System.Drawing.Size(476, 84)
		Me.grpParent.TabIndex = 3
		Me.grpParent.TabStop = False
		Me.grpParent.Tag = "@PARENT"
		Me.grpParent.Text = "Parent"
		Me.lblParentStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblParentStyle.Location = New System.Drawing.Point(16, 18)
		Me.lblParentStyle.Name = "lblParentStyle"
		Me.lblParentStyle.Size = New System.Drawing.Size(100, 20)
		Me.lblParentStyle.TabIndex = 0
		Me.lblParentStyle.Tag = "@TYPE"
		Me.lblParentStyle.Text = "Type"
		Me.lblParentStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cboParentStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboParentStyle.Location = New System.Drawing.Point(128, 18)
		Me.cboParentStyle.Name = "cboParentStyle"
		Me.cboParentStyle.Size = New System.Drawing.Size(196, 21)
		Me.cboParentStyle.TabIndex = 1
		Me.cboParentStyle.Text = "Parent Style"
		Me.txtParentName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtParentName.Location = New System.Drawing.Point(128, 52)
		Me.txtParentName.MaxLength = 40
		Me.txtParentName.Name = "txtParentName"
		Me.txtParentName.Size = New System.Drawing.Size(308, 20)
		Me.txtParentName.TabIndex = 3
		Me.cmdAssistParentName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistParentName.Location = New System.Drawing.Point(444, 52)
		Me.cmdAssistParentName.Name = "cmdAssistParentName"
		Me.cmdAssistParentName.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistParentName.TabIndex = 4
		Me.cmdAssistParentName.Text = "..."
		Me.lblParentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblParentName.Location = New System.Drawing.Point(16, 52)
		Me.lblParentName.Name = "lblParentName"
		Me.lblParentName.Size = New System.Drawing.Size(100, 20)
		Me.lblParentName.TabIndex = 2
		Me.lblParentName.Tag = "@NAME"
		Me.lblParentName.Text = "Name"
		Me.lblParentName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.tbcMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tbcMain.Controls.Add(Me.tbpDefault)
		Me.tbcMain.Controls.Add(Me.tbpUDF)
		Me.tbcMain.Location = New System.Drawing.Point(8, 146)
		Me.tbcMain.Name = "tbcMain"
		Me.tbcMain.SelectedIndex = 0
		Me.tbcMain.ShowToolTips = True
		Me.tbcMain.Size = New System.Drawing.Size(476, 157)
		Me.tbcMain.TabIndex = 5
		Me.tbpDefault.Controls.Add(Me.dtpDateDue)
		Me.tbpDefault.Controls.Add(Me.cmdAssistContact)
		Me.tbpDefault.Controls.Add(Me.txtDispatchFilePath)
		Me.tbpDefault.Controls.Add(Me.txtContact)
		Me.tbpDefault.Controls.Add(Me.cmdAssistDispatchFilePath)
		Me.tbpDefault.Controls.Add(Me.cmdAssistProfile)
		Me.tbpDefault.Controls.Add(Me.txtProfile)
		Me.tbpDefault.Controls.Add(Me.lblProfile)
		Me.tbpDefault.Controls.Add(Me.lblDateDue)
		Me.tbpDefault.Controls.Add(Me.lblContact)
		Me.tbpDefault.Controls.Add(Me.lblDispatchFilePath)
		Me.tbpDefault.Location = New System.Drawing.Point(4, 22)
		Me.tbpDefault.Name = "tbpDefault"
		Me.tbpDefault.Padding = New System.Windows.Forms.Padding(3)
		Me.tbpDefault.Size = New System.Drawing.Size(468, 131)
		Me.tbpDefault.TabIndex = 0
		Me.tbpDefault.Tag = "@DEFAULT"
		Me.tbpDefault.Text = "Default"
		Me.tbpDefault.UseVisualStyleBackColor = True
		Me.dtpDateDue.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.dtpDateDue.Location = New System.Drawing.Point(124, 104)
		Me.dtpDateDue.MinimumSize = New System.Drawing.Size(80, 21)
		Me.dtpDateDue.Name = "dtpDateDue"
		Me.dtpDateDue.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
		Me.dtpDateDue.ShowTime = False
		Me.dtpDateDue.Size = New System.Drawing.Size(336, 21)
		Me.dtpDateDue.TabIndex = 10
		Me.dtpDateDue.TextBoxPad = 9
		Me.dtpDateDue.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
		Me.cmdAssistContact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistContact.Location = New System.Drawing.Point(437, 41)
		Me.cmdAssistContact.Name = "cmdAssistContact"
		Me.cmdAssistContact.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistContact.TabIndex = 5
		Me.cmdAssistContact.Text = "..."
		Me.txtDispatchFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtDispatchFilePath.Enabled = False
		Me.txtDispatchFilePath.Location = New System.Drawing.Point(124, 73)
		Me.txtDispatchFilePath.Name = "txtDispatchFilePath"
		Me.txtDispatchFilePath.Size = New System.Drawing.Size(305, 20)
		Me.txtDispatchFilePath.TabIndex = 7
		Me.txtContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtContact.Location = New System.Drawing.Point(124, 41)
		Me.txtContact.Name = "txtContact"
		Me.txtContact.Size = New System.Drawing.Size(305, 20)
		Me.txtContact.TabIndex = 4
		Me.cmdAssistDispatchFilePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistDispatchFilePath.Enabled = False
		Me.cmdAssistDispatchFilePath.Location = New System.Drawing.Point(437, 73)
		Me.cmdAssistDispatchFilePath.Name = "cmdAssistDispatchFilePath"
		Me.cmdAssistDispatchFilePath.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistDispatchFilePath.TabIndex = 8
		Me.cmdAssistDispatchFilePath.Text = "..."
		Me.cmdAssistProfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAssistProfile.Location = New System.Drawing.Point(437, 9)
		Me.cmdAssistProfile.Name = "cmdAssistProfile"
		Me.cmdAssistProfile.Size = New System.Drawing.Size(23, 23)
		Me.cmdAssistProfile.TabIndex = 2
		Me.cmdAssistProfile.Text = "..."
		Me.txtProfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtProfile.Location = New System.Drawing.Point(124, 9)
		Me.txtProfile.Name = "txtProfile"
		Me.txtProfile.Size = New System.Drawing.Size(305, 20)
		Me.txtProfile.TabIndex = 1
		Me.lblProfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProfile.Location = New System.Drawing.Point(6, 9)
		Me.lblProfile.Name = "lblProfile"
		Me.lblProfile.Size = New System.Drawing.Size(122, 20)
		Me.lblProfile.TabIndex = 0
		Me.lblProfile.Tag = "@PROFILE"
		Me.lblProfile.Text = "Profile"
		Me.lblProfile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lblDateDue.Enabled = False
		Me.lblDateDue.Location = New System.Drawing.Point(6, 105)
		Me.lblDateDue.Name = "lblDateDue"
		Me.lblDateDue.Size = New System.Drawing.Size(122, 20)
		Me.lblDateDue.TabIndex = 9
		Me.lblDateDue.Tag = "@DUE_DATE"
		Me.lblDateDue.Text = "Date Due"
		Me.lblDateDue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lblContact.Location = New System.Drawing.Point(6, 41)
		Me.lblContact.Name = "lblContact"
		Me.lblContact.Size = New System.Drawing.Size(122, 20)
		Me.lblContact.TabIndex = 3
		Me.lblContact.Tag = "@CONTACT"
		Me.lblContact.Text = "Contact"
		Me.lblContact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lblDispatchFilePath.Enabled = False
		Me.lblDispatchFilePath.Location = New System.Drawing.Point(6, 73)
		Me.lblDispatchFilePath.Name = "lblDispatchFilePath"
		Me.lblDispatchFilePath.Size = New System.Drawing.Size(122, 20)
		Me.lblDispatchFilePath.TabIndex = 6
		Me.lblDispatchFilePath.Text = "Dispatch File Path"
		Me.lblDispatchFilePath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.tbpUDF.Controls.Add(Me.udfValues)
		Me.tbpUDF.Location = New System.Drawing.Point(4, 22)
		Me.tbpUDF.Name = "tbpUDF"
		Me.tbpUDF.Size = New System.Drawing.Size(468, 131)
		Me.tbpUDF.TabIndex = 4
		Me.tbpUDF.Tag = "@BGT_UDF"
		Me.tbpUDF.Text = "User Defined Fields"
		Me.tbpUDF.UseVisualStyleBackColor = True
		Me.udfValues.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.udfValues.Location = New System.Drawing.Point(3, 3)
		Me.udfValues.Name = "udfValues"
		Me.udfValues.Size = New System.Drawing.Size(459, 125)
		Me.udfValues.TabIndex = 0
		Me.udfValues.Tag = "@BGT_UDF"
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(492, 347)
		Me.Controls.Add(Me.tbcMain)
		Me.Controls.Add(Me.grpParent)
		Me.Controls.Add(Me.cmdAction)
		Me.Controls.Add(Me.chkAdjustmentGroup)
		Me.Controls.Add(Me.txtName)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdAssistName)
		Me.Controls.Add(Me.lblName)
		Me.Controls.Add(Me.rcsRecordIndex)
		Me.MinimumSize = New System.Drawing.Size(500, 381)
		Me.Name = "BudgetGroupManager"
		Me.Text = "BudgetGroupManager"
		CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grpParent.ResumeLayout(False)
		Me.grpParent.PerformLayout()
		Me.tbcMain.ResumeLayout(False)
		Me.tbpDefault.ResumeLayout(False)
		Me.tbpDefault.PerformLayout()
		Me.tbpUDF.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents tbcMain As System.Windows.Forms.TabControl
	Friend WithEvents tbpDefault As System.Windows.Forms.TabPage
	Friend WithEvents lblProfile As System.Windows.Forms.Label
	Friend WithEvents lblDateDue As System.Windows.Forms.Label
	Friend WithEvents cmdAssistContact As System.Windows.Forms.Button
	Friend WithEvents txtDispatchFilePath As System.Windows.Forms.TextBox
	Friend WithEvents lblContact As System.Windows.Forms.Label
	Friend WithEvents lblDispatchFilePath As System.Windows.Forms.Label
	Friend WithEvents txtContact As System.Windows.Forms.TextBox
	Friend WithEvents cmdAssistDispatchFilePath As System.Windows.Forms.Button
	Friend WithEvents cmdAssistProfile As System.Windows.Forms.Button
	Friend WithEvents txtProfile As System.Windows.Forms.TextBox
	Friend WithEvents tbpUDF As System.Windows.Forms.TabPage
	Friend WithEvents udfValues As Agora.SYTAREL.ucUserDefinedFieldsBudgetItemValueEditor
	Friend WithEvents dtpDateDue As Needle.ucDateTimePicker
	Friend WithEvents cmdAction As System.Windows.Forms.Button
	Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
	Friend WithEvents txtName As System.Windows.Forms.TextBox
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents cmdAssistName As System.Windows.Forms.Button
	Friend WithEvents lblName As System.Windows.Forms.Label
	Friend WithEvents rcsRecordIndex As Needle.RecordSelector
	Friend WithEvents chkAdjustmentGroup As System.Windows.Forms.CheckBox
	Friend WithEvents grpParent As System.Windows.Forms.GroupBox
	Friend WithEvents txtParentName As System.Windows.Forms.TextBox
	Friend WithEvents cmdAssistParentName As System.Windows.Forms.Button
	Friend WithEvents lblParentName As System.Windows.Forms.Label
	Friend WithEvents cboParentStyle As System.Windows.Forms.ComboBox
	Friend WithEvents lblParentStyle As System.Windows.Forms.Label

End Class
