Partial Class BudgetManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents cmdAssistName As System.Windows.Forms.Button
    Friend WithEvents cmdAssistContact As System.Windows.Forms.Button
    Friend WithEvents lblContact As System.Windows.Forms.Label
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents chkIsAudit As System.Windows.Forms.CheckBox
    Friend WithEvents txtProfile As System.Windows.Forms.TextBox
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents cmdAssistProfile As System.Windows.Forms.Button
    Friend WithEvents txtDispatchFilePath As System.Windows.Forms.TextBox
    Friend WithEvents lblDispatchFilePath As System.Windows.Forms.Label
    Friend WithEvents cmdAssistDispatchFilePath As System.Windows.Forms.Button
    Friend WithEvents lblDateDue As System.Windows.Forms.Label
    Friend WithEvents rcsRecordIndex As Agora.Needle.RecordSelector
    Friend WithEvents cmdAction As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents tbnVersion As Agora.Needle.TextBoxNumeric
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents tbpDefault As System.Windows.Forms.TabPage
    Friend WithEvents tbpUDF As System.Windows.Forms.TabPage
    Friend WithEvents udfValues As Agora.SYTAREL.ucUserDefinedFieldsBudgetItemValueEditor
    Friend WithEvents dtpDateDue As Agora.Needle.ucDateTimePicker
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetManager))
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.cmdAssistName = New System.Windows.Forms.Button
        Me.cmdAssistContact = New System.Windows.Forms.Button
        Me.lblContact = New System.Windows.Forms.Label
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.lblDateDue = New System.Windows.Forms.Label
        Me.txtDispatchFilePath = New System.Windows.Forms.TextBox
        Me.lblDispatchFilePath = New System.Windows.Forms.Label
        Me.cmdAssistDispatchFilePath = New System.Windows.Forms.Button
        Me.txtProfile = New System.Windows.Forms.TextBox
        Me.lblProfile = New System.Windows.Forms.Label
        Me.cmdAssistProfile = New System.Windows.Forms.Button
        Me.lblVersion = New System.Windows.Forms.Label
        Me.chkIsAudit = New System.Windows.Forms.CheckBox
        Me.rcsRecordIndex = New Agora.Needle.RecordSelector
        Me.cmdAction = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tbnVersion = New Agora.Needle.TextBoxNumeric
        Me.tbcMain = New System.Windows.Forms.TabControl
        Me.tbpDefault = New System.Windows.Forms.TabPage
        Me.dtpDateDue = New Agora.Needle.ucDateTimePicker
        Me.tbpUDF = New System.Windows.Forms.TabPage
        Me.udfValues = New Agora.SYTAREL.ucUserDefinedFieldsBudgetItemValueEditor
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcMain.SuspendLayout()
        Me.tbpDefault.SuspendLayout()
        Me.tbpUDF.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtName
        '
        Me.txtName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(136, 8)
        Me.txtName.MaxLength = 40
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(312, 20)
        Me.txtName.TabIndex = 1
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
        'cmdAssistName
        '
        Me.cmdAssistName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistName.Location = New System.Drawing.Point(454, 7)
        Me.cmdAssistName.Name = "cmdAssistName"
        Me.cmdAssistName.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistName.TabIndex = 2
        Me.cmdAssistName.Text = "..."
        Me.cmdAssistName.Visible = False
        '
        'cmdAssistContact
        '
        Me.cmdAssistContact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistContact.Location = New System.Drawing.Point(430, 41)
        Me.cmdAssistContact.Name = "cmdAssistContact"
        Me.cmdAssistContact.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistContact.TabIndex = 5
        Me.cmdAssistContact.Text = "..."
        '
        'lblContact
        '
        Me.lblContact.Location = New System.Drawing.Point(6, 41)
        Me.lblContact.Name = "lblContact"
        Me.lblContact.Size = New System.Drawing.Size(118, 20)
        Me.lblContact.TabIndex = 3
        Me.lblContact.Tag = "@CONTACT"
        Me.lblContact.Text = "Contact"
        Me.lblContact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtContact
        '
        Me.txtContact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtContact.Location = New System.Drawing.Point(124, 41)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(298, 20)
        Me.txtContact.TabIndex = 4
        '
        'lblDateDue
        '
        Me.lblDateDue.Enabled = False
        Me.lblDateDue.Location = New System.Drawing.Point(6, 105)
        Me.lblDateDue.Name = "lblDateDue"
        Me.lblDateDue.Size = New System.Drawing.Size(118, 20)
        Me.lblDateDue.TabIndex = 9
        Me.lblDateDue.Tag = "@DUE_DATE"
        Me.lblDateDue.Text = "Date Due"
        Me.lblDateDue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDispatchFilePath
        '
        Me.txtDispatchFilePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtDispatchFilePath.Enabled = False
        Me.txtDispatchFilePath.Location = New System.Drawing.Point(124, 73)
        Me.txtDispatchFilePath.Name = "txtDispatchFilePath"
        Me.txtDispatchFilePath.Size = New System.Drawing.Size(298, 20)
        Me.txtDispatchFilePath.TabIndex = 7
        '
        'lblDispatchFilePath
        '
        Me.lblDispatchFilePath.Enabled = False
        Me.lblDispatchFilePath.Location = New System.Drawing.Point(6, 73)
        Me.lblDispatchFilePath.Name = "lblDispatchFilePath"
        Me.lblDispatchFilePath.Size = New System.Drawing.Size(118, 20)
        Me.lblDispatchFilePath.TabIndex = 6
        Me.lblDispatchFilePath.Text = "Dispatch File Path"
        Me.lblDispatchFilePath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistDispatchFilePath
        '
        Me.cmdAssistDispatchFilePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistDispatchFilePath.Enabled = False
        Me.cmdAssistDispatchFilePath.Location = New System.Drawing.Point(430, 73)
        Me.cmdAssistDispatchFilePath.Name = "cmdAssistDispatchFilePath"
        Me.cmdAssistDispatchFilePath.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistDispatchFilePath.TabIndex = 8
        Me.cmdAssistDispatchFilePath.Text = "..."
        '
        'txtProfile
        '
        Me.txtProfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtProfile.Location = New System.Drawing.Point(124, 9)
        Me.txtProfile.Name = "txtProfile"
        Me.txtProfile.Size = New System.Drawing.Size(298, 20)
        Me.txtProfile.TabIndex = 1
        '
        'lblProfile
        '
        Me.lblProfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfile.Location = New System.Drawing.Point(6, 9)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(118, 20)
        Me.lblProfile.TabIndex = 0
        Me.lblProfile.Tag = "@PROFILE"
        Me.lblProfile.Text = "Profile"
        Me.lblProfile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistProfile
        '
        Me.cmdAssistProfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistProfile.Location = New System.Drawing.Point(430, 9)
        Me.cmdAssistProfile.Name = "cmdAssistProfile"
        Me.cmdAssistProfile.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistProfile.TabIndex = 2
        Me.cmdAssistProfile.Text = "..."
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(8, 40)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(100, 20)
        Me.lblVersion.TabIndex = 3
        Me.lblVersion.Tag = "@VERSION"
        Me.lblVersion.Text = "Version"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkIsAudit
        '
        Me.chkIsAudit.Enabled = False
        Me.chkIsAudit.Location = New System.Drawing.Point(136, 72)
        Me.chkIsAudit.Name = "chkIsAudit"
        Me.chkIsAudit.Size = New System.Drawing.Size(104, 18)
        Me.chkIsAudit.TabIndex = 5
        Me.chkIsAudit.Tag = "@BGT_AUDITING"
        Me.chkIsAudit.Text = "Auditing"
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
        Me.rcsRecordIndex.Location = New System.Drawing.Point(8, 266)
        Me.rcsRecordIndex.Name = "rcsRecordIndex"
        Me.rcsRecordIndex.RecordCount = 0
        Me.rcsRecordIndex.RecordCurrent = 1
        Me.rcsRecordIndex.Size = New System.Drawing.Size(340, 23)
        Me.rcsRecordIndex.TabIndex = 7
        '
        'cmdAction
        '
        Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
        Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAction.Location = New System.Drawing.Point(296, 261)
        Me.cmdAction.Name = "cmdAction"
        Me.cmdAction.Size = New System.Drawing.Size(88, 32)
        Me.cmdAction.TabIndex = 8
        Me.cmdAction.Text = "&Action"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(392, 261)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 9
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "Close"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'tbnVersion
        '
        Me.tbnVersion.Location = New System.Drawing.Point(136, 40)
        Me.tbnVersion.MaximumValue = 20000
        Me.tbnVersion.Name = "tbnVersion"
        Me.tbnVersion.Size = New System.Drawing.Size(104, 20)
        Me.tbnVersion.TabIndex = 4
        Me.tbnVersion.Text = "1"
        '
        'tbcMain
        '
        Me.tbcMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcMain.Controls.Add(Me.tbpDefault)
        Me.tbcMain.Controls.Add(Me.tbpUDF)
        Me.tbcMain.Location = New System.Drawing.Point(8, 96)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.ShowToolTips = True
        Me.tbcMain.Size = New System.Drawing.Size(473, 157)
        Me.tbcMain.TabIndex = 6
        '
        'tbpDefault
        '
        Me.tbpDefault.Controls.Add(Me.dtpDateDue)
        Me.tbpDefault.Controls.Add(Me.lblProfile)
        Me.tbpDefault.Controls.Add(Me.lblDateDue)
        Me.tbpDefault.Controls.Add(Me.cmdAssistContact)
        Me.tbpDefault.Controls.Add(Me.txtDispatchFilePath)
        Me.tbpDefault.Controls.Add(Me.lblContact)
        Me.tbpDefault.Controls.Add(Me.lblDispatchFilePath)
        Me.tbpDefault.Controls.Add(Me.txtContact)
        Me.tbpDefault.Controls.Add(Me.cmdAssistDispatchFilePath)
        Me.tbpDefault.Controls.Add(Me.cmdAssistProfile)
        Me.tbpDefault.Controls.Add(Me.txtProfile)
        Me.tbpDefault.Location = New System.Drawing.Point(4, 22)
        Me.tbpDefault.Name = "tbpDefault"
        Me.tbpDefault.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpDefault.Size = New System.Drawing.Size(465, 131)
        Me.tbpDefault.TabIndex = 0
        Me.tbpDefault.Tag = "@DEFAULT"
        Me.tbpDefault.Text = "Default"
        Me.tbpDefault.UseVisualStyleBackColor = True
        '
        'dtpDateDue
        '
        Me.dtpDateDue.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.dtpDateDue.Location = New System.Drawing.Point(124, 104)
        Me.dtpDateDue.MinimumSize = New System.Drawing.Size(80, 21)
        Me.dtpDateDue.Name = "dtpDateDue"
        Me.dtpDateDue.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
        Me.dtpDateDue.ShowTime = False
        Me.dtpDateDue.Size = New System.Drawing.Size(329, 21)
        Me.dtpDateDue.TabIndex = 10
        Me.dtpDateDue.TextBoxPad = 9
        Me.dtpDateDue.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
        '
        'tbpUDF
        '
        Me.tbpUDF.Controls.Add(Me.udfValues)
        Me.tbpUDF.Location = New System.Drawing.Point(4, 22)
        Me.tbpUDF.Name = "tbpUDF"
        Me.tbpUDF.Size = New System.Drawing.Size(465, 131)
        Me.tbpUDF.TabIndex = 4
        Me.tbpUDF.Tag = "@BGT_UDF"
        Me.tbpUDF.Text = "User Defined Fields"
        Me.tbpUDF.UseVisualStyleBackColor = True
        '
        'udfValues
        '
        Me.udfValues.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.udfValues.Location = New System.Drawing.Point(3, 3)
        Me.udfValues.Name = "udfValues"
        Me.udfValues.Size = New System.Drawing.Size(456, 125)
        Me.udfValues.TabIndex = 0
        '
        'BudgetManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 303)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.tbnVersion)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmdAction)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.chkIsAudit)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.cmdAssistName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.rcsRecordIndex)
        Me.MinimumSize = New System.Drawing.Size(496, 337)
        Me.Name = "BudgetManager"
        Me.Text = "Budget Manager"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcMain.ResumeLayout(False)
        Me.tbpDefault.ResumeLayout(False)
        Me.tbpDefault.PerformLayout()
        Me.tbpUDF.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
