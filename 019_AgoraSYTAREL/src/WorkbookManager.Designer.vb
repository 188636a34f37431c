Partial Public Class WorkbookManager
    Inherits System.Windows.Forms.Form

#Region " Dispose "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub

#End Region

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents tbpDetail As System.Windows.Forms.TabPage
    Friend WithEvents tbpWorksheets As System.Windows.Forms.TabPage
    Friend WithEvents tbpDates As System.Windows.Forms.TabPage
    Friend WithEvents tbpOptions As System.Windows.Forms.TabPage
    Friend WithEvents grpTransferStyle As System.Windows.Forms.GroupBox
    Friend WithEvents rdoTransferStyleWriteAsTransactions As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTransferStyleComputeMovement As System.Windows.Forms.RadioButton
    Friend WithEvents chkIsRoughBook As System.Windows.Forms.CheckBox
    Friend WithEvents grpDeleteAction As System.Windows.Forms.GroupBox
    Friend WithEvents rdoDeleteActionPreserveLedgerData As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDeleteActionDeleteLedgerData As System.Windows.Forms.RadioButton
    Friend WithEvents tbpUDF As System.Windows.Forms.TabPage
    Friend WithEvents udfValues As Agora.SYTAREL.ucUserDefinedFieldsBudgetItemValueEditor
    Friend WithEvents dtpDateDue As Agora.Needle.ucDateTimePicker
    Friend WithEvents dtpLastTransfer As Agora.Needle.ucDateTimePicker
    Friend WithEvents dtpLastValidated As Agora.Needle.ucDateTimePicker
    Friend WithEvents dtpDateReceived As Agora.Needle.ucDateTimePicker
    Friend WithEvents dtpDateDispatched As Agora.Needle.ucDateTimePicker
    Friend WithEvents cmdAction As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents txtBudgetGroup As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cmdAssistBudgetGroup As System.Windows.Forms.Button
    Friend WithEvents lblBudgetGroup As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents rcsRecordIndex As Agora.Needle.RecordSelector
    Friend WithEvents txtDispatchFilePath As System.Windows.Forms.TextBox
    Friend WithEvents lblDispatchFilePath As System.Windows.Forms.Label
    Friend WithEvents cmdAssistDispatchFilePath As System.Windows.Forms.Button
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents lblContact As System.Windows.Forms.Label
    Friend WithEvents cmdAssistContact As System.Windows.Forms.Button
    Friend WithEvents txtProfile As System.Windows.Forms.TextBox
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents cmdAssistProfile As System.Windows.Forms.Button
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents txtNotesWorksheet As System.Windows.Forms.TextBox
    Friend WithEvents lblNotesWorksheet As System.Windows.Forms.Label
    Friend WithEvents cmdAssistNotesWorksheet As System.Windows.Forms.Button
    Friend WithEvents lblTransferWorksheets As System.Windows.Forms.Label
    Friend WithEvents cmdAssistTransferWorksheets As System.Windows.Forms.Button
    Friend WithEvents lvTransferWorksheets As System.Windows.Forms.ListView
    Friend WithEvents lblLastTransfer As System.Windows.Forms.Label
    Friend WithEvents lblLastValidated As System.Windows.Forms.Label
    Friend WithEvents lblDateDispatched As System.Windows.Forms.Label
    Friend WithEvents lblDateDue As System.Windows.Forms.Label
    Friend WithEvents cmdAssistName As System.Windows.Forms.Button
    Friend WithEvents SheetName As System.Windows.Forms.ColumnHeader
    Friend WithEvents TransferName As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtFileStatus As System.Windows.Forms.TextBox
    Friend WithEvents cmdAssistFileStatus As System.Windows.Forms.Button
    Friend WithEvents lblFileStatus As System.Windows.Forms.Label
    Friend WithEvents txtProcessingStatus As System.Windows.Forms.TextBox
    Friend WithEvents lblProcessingStatus As System.Windows.Forms.Label
    Friend WithEvents lblDateReceived As System.Windows.Forms.Label
    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WorkbookManager))
        Me.cmdAction = New System.Windows.Forms.Button
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.txtBudgetGroup = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.cmdAssistBudgetGroup = New System.Windows.Forms.Button
        Me.lblBudgetGroup = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblName = New System.Windows.Forms.Label
        Me.txtDispatchFilePath = New System.Windows.Forms.TextBox
        Me.lblDispatchFilePath = New System.Windows.Forms.Label
        Me.cmdAssistDispatchFilePath = New System.Windows.Forms.Button
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.lblContact = New System.Windows.Forms.Label
        Me.cmdAssistContact = New System.Windows.Forms.Button
        Me.txtProfile = New System.Windows.Forms.TextBox
        Me.lblProfile = New System.Windows.Forms.Label
        Me.cmdAssistProfile = New System.Windows.Forms.Button
        Me.txtFileStatus = New System.Windows.Forms.TextBox
        Me.cmdAssistFileStatus = New System.Windows.Forms.Button
        Me.lblFileStatus = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.lblComments = New System.Windows.Forms.Label
        Me.lvTransferWorksheets = New System.Windows.Forms.ListView
        Me.SheetName = New System.Windows.Forms.ColumnHeader
        Me.TransferName = New System.Windows.Forms.ColumnHeader
        Me.txtNotesWorksheet = New System.Windows.Forms.TextBox
        Me.lblNotesWorksheet = New System.Windows.Forms.Label
        Me.cmdAssistNotesWorksheet = New System.Windows.Forms.Button
        Me.lblTransferWorksheets = New System.Windows.Forms.Label
        Me.cmdAssistTransferWorksheets = New System.Windows.Forms.Button
        Me.txtProcessingStatus = New System.Windows.Forms.TextBox
        Me.lblProcessingStatus = New System.Windows.Forms.Label
        Me.lblLastTransfer = New System.Windows.Forms.Label
        Me.lblLastValidated = New System.Windows.Forms.Label
        Me.lblDateReceived = New System.Windows.Forms.Label
        Me.lblDateDispatched = New System.Windows.Forms.Label
        Me.lblDateDue = New System.Windows.Forms.Label
        Me.cmdAssistName = New System.Windows.Forms.Button
        Me.tbcMain = New System.Windows.Forms.TabControl
        Me.tbpDetail = New System.Windows.Forms.TabPage
        Me.tbpWorksheets = New System.Windows.Forms.TabPage
        Me.tbpDates = New System.Windows.Forms.TabPage
        Me.dtpLastTransfer = New Agora.Needle.ucDateTimePicker
        Me.dtpLastValidated = New Agora.Needle.ucDateTimePicker
        Me.dtpDateReceived = New Agora.Needle.ucDateTimePicker
        Me.dtpDateDispatched = New Agora.Needle.ucDateTimePicker
        Me.dtpDateDue = New Agora.Needle.ucDateTimePicker
        Me.tbpUDF = New System.Windows.Forms.TabPage
        Me.udfValues = New Agora.SYTAREL.ucUserDefinedFieldsBudgetItemValueEditor
        Me.tbpOptions = New System.Windows.Forms.TabPage
        Me.grpDeleteAction = New System.Windows.Forms.GroupBox
        Me.rdoDeleteActionPreserveLedgerData = New System.Windows.Forms.RadioButton
        Me.rdoDeleteActionDeleteLedgerData = New System.Windows.Forms.RadioButton
        Me.grpTransferStyle = New System.Windows.Forms.GroupBox
        Me.rdoTransferStyleWriteAsTransactions = New System.Windows.Forms.RadioButton
        Me.rdoTransferStyleComputeMovement = New System.Windows.Forms.RadioButton
        Me.chkIsRoughBook = New System.Windows.Forms.CheckBox
        Me.rcsRecordIndex = New Agora.Needle.RecordSelector
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcMain.SuspendLayout()
        Me.tbpDetail.SuspendLayout()
        Me.tbpWorksheets.SuspendLayout()
        Me.tbpDates.SuspendLayout()
        Me.tbpUDF.SuspendLayout()
        Me.tbpOptions.SuspendLayout()
        Me.grpDeleteAction.SuspendLayout()
        Me.grpTransferStyle.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAction
        '
        Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
        Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAction.Location = New System.Drawing.Point(296, 362)
        Me.cmdAction.Name = "cmdAction"
        Me.cmdAction.Size = New System.Drawing.Size(88, 32)
        Me.cmdAction.TabIndex = 16
        Me.cmdAction.Text = "&Action"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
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
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(392, 362)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 17
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "Close"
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
        'txtDispatchFilePath
        '
        Me.txtDispatchFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDispatchFilePath.Enabled = False
        Me.txtDispatchFilePath.Location = New System.Drawing.Point(124, 41)
        Me.txtDispatchFilePath.Name = "txtDispatchFilePath"
        Me.txtDispatchFilePath.Size = New System.Drawing.Size(304, 20)
        Me.txtDispatchFilePath.TabIndex = 4
        '
        'lblDispatchFilePath
        '
        Me.lblDispatchFilePath.Enabled = False
        Me.lblDispatchFilePath.Location = New System.Drawing.Point(6, 41)
        Me.lblDispatchFilePath.Name = "lblDispatchFilePath"
        Me.lblDispatchFilePath.Size = New System.Drawing.Size(112, 20)
        Me.lblDispatchFilePath.TabIndex = 3
        Me.lblDispatchFilePath.Text = "Dispatch File Path"
        Me.lblDispatchFilePath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistDispatchFilePath
        '
        Me.cmdAssistDispatchFilePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistDispatchFilePath.Enabled = False
        Me.cmdAssistDispatchFilePath.Location = New System.Drawing.Point(436, 39)
        Me.cmdAssistDispatchFilePath.Name = "cmdAssistDispatchFilePath"
        Me.cmdAssistDispatchFilePath.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistDispatchFilePath.TabIndex = 5
        Me.cmdAssistDispatchFilePath.Text = "..."
        '
        'txtContact
        '
        Me.txtContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtContact.Location = New System.Drawing.Point(124, 9)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(304, 20)
        Me.txtContact.TabIndex = 1
        '
        'lblContact
        '
        Me.lblContact.Location = New System.Drawing.Point(6, 9)
        Me.lblContact.Name = "lblContact"
        Me.lblContact.Size = New System.Drawing.Size(112, 20)
        Me.lblContact.TabIndex = 0
        Me.lblContact.Tag = "@CONTACT"
        Me.lblContact.Text = "Contact"
        Me.lblContact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistContact
        '
        Me.cmdAssistContact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistContact.Location = New System.Drawing.Point(436, 8)
        Me.cmdAssistContact.Name = "cmdAssistContact"
        Me.cmdAssistContact.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistContact.TabIndex = 2
        Me.cmdAssistContact.Text = "..."
        '
        'txtProfile
        '
        Me.txtProfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProfile.Location = New System.Drawing.Point(136, 72)
        Me.txtProfile.Name = "txtProfile"
        Me.txtProfile.Size = New System.Drawing.Size(304, 20)
        Me.txtProfile.TabIndex = 7
        '
        'lblProfile
        '
        Me.lblProfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfile.Location = New System.Drawing.Point(8, 72)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(120, 20)
        Me.lblProfile.TabIndex = 6
        Me.lblProfile.Tag = "@PROFILE"
        Me.lblProfile.Text = "Profile"
        Me.lblProfile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistProfile
        '
        Me.cmdAssistProfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistProfile.Location = New System.Drawing.Point(448, 72)
        Me.cmdAssistProfile.Name = "cmdAssistProfile"
        Me.cmdAssistProfile.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistProfile.TabIndex = 8
        Me.cmdAssistProfile.Text = "..."
        '
        'txtFileStatus
        '
        Me.txtFileStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileStatus.Location = New System.Drawing.Point(136, 104)
        Me.txtFileStatus.Name = "txtFileStatus"
        Me.txtFileStatus.Size = New System.Drawing.Size(144, 20)
        Me.txtFileStatus.TabIndex = 10
        '
        'cmdAssistFileStatus
        '
        Me.cmdAssistFileStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistFileStatus.Location = New System.Drawing.Point(288, 104)
        Me.cmdAssistFileStatus.Name = "cmdAssistFileStatus"
        Me.cmdAssistFileStatus.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistFileStatus.TabIndex = 11
        Me.cmdAssistFileStatus.Text = "..."
        '
        'lblFileStatus
        '
        Me.lblFileStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileStatus.Location = New System.Drawing.Point(8, 104)
        Me.lblFileStatus.Name = "lblFileStatus"
        Me.lblFileStatus.Size = New System.Drawing.Size(120, 20)
        Me.lblFileStatus.TabIndex = 9
        Me.lblFileStatus.Tag = "@BGT_STATUS"
        Me.lblFileStatus.Text = "Workbook Status"
        Me.lblFileStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComments.Location = New System.Drawing.Point(124, 72)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(304, 82)
        Me.txtComments.TabIndex = 7
        '
        'lblComments
        '
        Me.lblComments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComments.Location = New System.Drawing.Point(6, 72)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(112, 20)
        Me.lblComments.TabIndex = 6
        Me.lblComments.Tag = "@BGT_COMMENTS"
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvTransferWorksheets
        '
        Me.lvTransferWorksheets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvTransferWorksheets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SheetName, Me.TransferName})
        Me.lvTransferWorksheets.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvTransferWorksheets.Location = New System.Drawing.Point(124, 41)
        Me.lvTransferWorksheets.Name = "lvTransferWorksheets"
        Me.lvTransferWorksheets.Size = New System.Drawing.Size(304, 113)
        Me.lvTransferWorksheets.TabIndex = 4
        Me.lvTransferWorksheets.UseCompatibleStateImageBehavior = False
        Me.lvTransferWorksheets.View = System.Windows.Forms.View.Details
        '
        'SheetName
        '
        Me.SheetName.Tag = "@XLBM_SHT_NAME"
        Me.SheetName.Text = "Sheet Name"
        Me.SheetName.Width = 150
        '
        'TransferName
        '
        Me.TransferName.Tag = "@TRANSFER_NAME"
        Me.TransferName.Text = "Transfer name"
        Me.TransferName.Width = 150
        '
        'txtNotesWorksheet
        '
        Me.txtNotesWorksheet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNotesWorksheet.Enabled = False
        Me.txtNotesWorksheet.Location = New System.Drawing.Point(124, 9)
        Me.txtNotesWorksheet.Name = "txtNotesWorksheet"
        Me.txtNotesWorksheet.Size = New System.Drawing.Size(304, 20)
        Me.txtNotesWorksheet.TabIndex = 1
        '
        'lblNotesWorksheet
        '
        Me.lblNotesWorksheet.Enabled = False
        Me.lblNotesWorksheet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotesWorksheet.Location = New System.Drawing.Point(6, 9)
        Me.lblNotesWorksheet.Name = "lblNotesWorksheet"
        Me.lblNotesWorksheet.Size = New System.Drawing.Size(100, 20)
        Me.lblNotesWorksheet.TabIndex = 0
        Me.lblNotesWorksheet.Tag = "@NOTES"
        Me.lblNotesWorksheet.Text = "Notes"
        Me.lblNotesWorksheet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistNotesWorksheet
        '
        Me.cmdAssistNotesWorksheet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistNotesWorksheet.Enabled = False
        Me.cmdAssistNotesWorksheet.Location = New System.Drawing.Point(436, 8)
        Me.cmdAssistNotesWorksheet.Name = "cmdAssistNotesWorksheet"
        Me.cmdAssistNotesWorksheet.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistNotesWorksheet.TabIndex = 2
        Me.cmdAssistNotesWorksheet.Text = "..."
        '
        'lblTransferWorksheets
        '
        Me.lblTransferWorksheets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransferWorksheets.Location = New System.Drawing.Point(6, 41)
        Me.lblTransferWorksheets.Name = "lblTransferWorksheets"
        Me.lblTransferWorksheets.Size = New System.Drawing.Size(100, 20)
        Me.lblTransferWorksheets.TabIndex = 3
        Me.lblTransferWorksheets.Tag = "@TRANSFER"
        Me.lblTransferWorksheets.Text = "Transfer"
        Me.lblTransferWorksheets.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistTransferWorksheets
        '
        Me.cmdAssistTransferWorksheets.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistTransferWorksheets.Location = New System.Drawing.Point(436, 39)
        Me.cmdAssistTransferWorksheets.Name = "cmdAssistTransferWorksheets"
        Me.cmdAssistTransferWorksheets.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistTransferWorksheets.TabIndex = 5
        Me.cmdAssistTransferWorksheets.Text = "..."
        '
        'txtProcessingStatus
        '
        Me.txtProcessingStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProcessingStatus.Enabled = False
        Me.txtProcessingStatus.Location = New System.Drawing.Point(136, 330)
        Me.txtProcessingStatus.Name = "txtProcessingStatus"
        Me.txtProcessingStatus.Size = New System.Drawing.Size(304, 20)
        Me.txtProcessingStatus.TabIndex = 14
        '
        'lblProcessingStatus
        '
        Me.lblProcessingStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProcessingStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessingStatus.Location = New System.Drawing.Point(8, 330)
        Me.lblProcessingStatus.Name = "lblProcessingStatus"
        Me.lblProcessingStatus.Size = New System.Drawing.Size(120, 20)
        Me.lblProcessingStatus.TabIndex = 13
        Me.lblProcessingStatus.Tag = "@PROC_STATUS"
        Me.lblProcessingStatus.Text = "Processing Status"
        Me.lblProcessingStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLastTransfer
        '
        Me.lblLastTransfer.Location = New System.Drawing.Point(6, 137)
        Me.lblLastTransfer.Name = "lblLastTransfer"
        Me.lblLastTransfer.Size = New System.Drawing.Size(112, 20)
        Me.lblLastTransfer.TabIndex = 8
        Me.lblLastTransfer.Tag = "@BGT_LASTTFER"
        Me.lblLastTransfer.Text = "Last Transfer"
        Me.lblLastTransfer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLastValidated
        '
        Me.lblLastValidated.Location = New System.Drawing.Point(6, 105)
        Me.lblLastValidated.Name = "lblLastValidated"
        Me.lblLastValidated.Size = New System.Drawing.Size(112, 20)
        Me.lblLastValidated.TabIndex = 6
        Me.lblLastValidated.Tag = "@BGT_LASTVALID"
        Me.lblLastValidated.Text = "Last Validated"
        Me.lblLastValidated.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDateReceived
        '
        Me.lblDateReceived.Enabled = False
        Me.lblDateReceived.Location = New System.Drawing.Point(6, 74)
        Me.lblDateReceived.Name = "lblDateReceived"
        Me.lblDateReceived.Size = New System.Drawing.Size(112, 20)
        Me.lblDateReceived.TabIndex = 4
        Me.lblDateReceived.Tag = "@BGT_DATERECD"
        Me.lblDateReceived.Text = "Date Received"
        Me.lblDateReceived.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDateDispatched
        '
        Me.lblDateDispatched.Location = New System.Drawing.Point(6, 41)
        Me.lblDateDispatched.Name = "lblDateDispatched"
        Me.lblDateDispatched.Size = New System.Drawing.Size(112, 20)
        Me.lblDateDispatched.TabIndex = 2
        Me.lblDateDispatched.Tag = "@DISPATCH_DATE"
        Me.lblDateDispatched.Text = "Date Dispatched"
        Me.lblDateDispatched.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDateDue
        '
        Me.lblDateDue.Location = New System.Drawing.Point(6, 9)
        Me.lblDateDue.Name = "lblDateDue"
        Me.lblDateDue.Size = New System.Drawing.Size(112, 20)
        Me.lblDateDue.TabIndex = 0
        Me.lblDateDue.Tag = "@DUE_DATE"
        Me.lblDateDue.Text = "Date Due"
        Me.lblDateDue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'tbcMain
        '
        Me.tbcMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcMain.Controls.Add(Me.tbpDetail)
        Me.tbcMain.Controls.Add(Me.tbpWorksheets)
        Me.tbcMain.Controls.Add(Me.tbpDates)
        Me.tbcMain.Controls.Add(Me.tbpUDF)
        Me.tbcMain.Controls.Add(Me.tbpOptions)
        Me.tbcMain.Location = New System.Drawing.Point(8, 133)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.ShowToolTips = True
        Me.tbcMain.Size = New System.Drawing.Size(473, 190)
        Me.tbcMain.TabIndex = 12
        '
        'tbpDetail
        '
        Me.tbpDetail.Controls.Add(Me.lblContact)
        Me.tbpDetail.Controls.Add(Me.cmdAssistDispatchFilePath)
        Me.tbpDetail.Controls.Add(Me.lblDispatchFilePath)
        Me.tbpDetail.Controls.Add(Me.cmdAssistContact)
        Me.tbpDetail.Controls.Add(Me.lblComments)
        Me.tbpDetail.Controls.Add(Me.txtDispatchFilePath)
        Me.tbpDetail.Controls.Add(Me.txtContact)
        Me.tbpDetail.Controls.Add(Me.txtComments)
        Me.tbpDetail.Location = New System.Drawing.Point(4, 22)
        Me.tbpDetail.Name = "tbpDetail"
        Me.tbpDetail.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpDetail.Size = New System.Drawing.Size(465, 164)
        Me.tbpDetail.TabIndex = 0
        Me.tbpDetail.Tag = "@DETAIL"
        Me.tbpDetail.Text = "Detail"
        Me.tbpDetail.UseVisualStyleBackColor = True
        '
        'tbpWorksheets
        '
        Me.tbpWorksheets.Controls.Add(Me.lvTransferWorksheets)
        Me.tbpWorksheets.Controls.Add(Me.txtNotesWorksheet)
        Me.tbpWorksheets.Controls.Add(Me.cmdAssistTransferWorksheets)
        Me.tbpWorksheets.Controls.Add(Me.lblNotesWorksheet)
        Me.tbpWorksheets.Controls.Add(Me.lblTransferWorksheets)
        Me.tbpWorksheets.Controls.Add(Me.cmdAssistNotesWorksheet)
        Me.tbpWorksheets.Location = New System.Drawing.Point(4, 22)
        Me.tbpWorksheets.Name = "tbpWorksheets"
        Me.tbpWorksheets.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpWorksheets.Size = New System.Drawing.Size(465, 164)
        Me.tbpWorksheets.TabIndex = 1
        Me.tbpWorksheets.Tag = "@BGT_WORKSHEET"
        Me.tbpWorksheets.Text = "Worksheets"
        Me.tbpWorksheets.UseVisualStyleBackColor = True
        '
        'tbpDates
        '
        Me.tbpDates.Controls.Add(Me.lblDateDue)
        Me.tbpDates.Controls.Add(Me.dtpLastTransfer)
        Me.tbpDates.Controls.Add(Me.dtpLastValidated)
        Me.tbpDates.Controls.Add(Me.dtpDateReceived)
        Me.tbpDates.Controls.Add(Me.dtpDateDispatched)
        Me.tbpDates.Controls.Add(Me.dtpDateDue)
        Me.tbpDates.Controls.Add(Me.lblDateDispatched)
        Me.tbpDates.Controls.Add(Me.lblDateReceived)
        Me.tbpDates.Controls.Add(Me.lblLastValidated)
        Me.tbpDates.Controls.Add(Me.lblLastTransfer)
        Me.tbpDates.Location = New System.Drawing.Point(4, 22)
        Me.tbpDates.Name = "tbpDates"
        Me.tbpDates.Size = New System.Drawing.Size(465, 164)
        Me.tbpDates.TabIndex = 2
        Me.tbpDates.Tag = "@DATE"
        Me.tbpDates.Text = "Date"
        Me.tbpDates.UseVisualStyleBackColor = True
        '
        'dtpLastTransfer
        '
        Me.dtpLastTransfer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.dtpLastTransfer.Location = New System.Drawing.Point(124, 136)
        Me.dtpLastTransfer.MinimumSize = New System.Drawing.Size(80, 21)
        Me.dtpLastTransfer.Name = "dtpLastTransfer"
        Me.dtpLastTransfer.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
        Me.dtpLastTransfer.ShowTime = True
        Me.dtpLastTransfer.Size = New System.Drawing.Size(335, 21)
        Me.dtpLastTransfer.TabIndex = 9
        Me.dtpLastTransfer.TextBoxPad = 9
        Me.dtpLastTransfer.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
        '
        'dtpLastValidated
        '
        Me.dtpLastValidated.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.dtpLastValidated.Location = New System.Drawing.Point(124, 105)
        Me.dtpLastValidated.MinimumSize = New System.Drawing.Size(80, 21)
        Me.dtpLastValidated.Name = "dtpLastValidated"
        Me.dtpLastValidated.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
        Me.dtpLastValidated.ShowTime = True
        Me.dtpLastValidated.Size = New System.Drawing.Size(335, 21)
        Me.dtpLastValidated.TabIndex = 7
        Me.dtpLastValidated.TextBoxPad = 9
        Me.dtpLastValidated.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
        '
        'dtpDateReceived
        '
        Me.dtpDateReceived.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.dtpDateReceived.Location = New System.Drawing.Point(124, 73)
        Me.dtpDateReceived.MinimumSize = New System.Drawing.Size(80, 21)
        Me.dtpDateReceived.Name = "dtpDateReceived"
        Me.dtpDateReceived.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
        Me.dtpDateReceived.ShowTime = True
        Me.dtpDateReceived.Size = New System.Drawing.Size(335, 21)
        Me.dtpDateReceived.TabIndex = 5
        Me.dtpDateReceived.TextBoxPad = 9
        Me.dtpDateReceived.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
        '
        'dtpDateDispatched
        '
        Me.dtpDateDispatched.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.dtpDateDispatched.Location = New System.Drawing.Point(124, 40)
        Me.dtpDateDispatched.MinimumSize = New System.Drawing.Size(80, 21)
        Me.dtpDateDispatched.Name = "dtpDateDispatched"
        Me.dtpDateDispatched.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
        Me.dtpDateDispatched.ShowTime = True
        Me.dtpDateDispatched.Size = New System.Drawing.Size(335, 21)
        Me.dtpDateDispatched.TabIndex = 3
        Me.dtpDateDispatched.TextBoxPad = 9
        Me.dtpDateDispatched.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
        '
        'dtpDateDue
        '
        Me.dtpDateDue.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.dtpDateDue.Location = New System.Drawing.Point(124, 9)
        Me.dtpDateDue.MinimumSize = New System.Drawing.Size(80, 21)
        Me.dtpDateDue.Name = "dtpDateDue"
        Me.dtpDateDue.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
        Me.dtpDateDue.ShowTime = False
        Me.dtpDateDue.Size = New System.Drawing.Size(335, 21)
        Me.dtpDateDue.TabIndex = 1
        Me.dtpDateDue.TextBoxPad = 9
        Me.dtpDateDue.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
        '
        'tbpUDF
        '
        Me.tbpUDF.Controls.Add(Me.udfValues)
        Me.tbpUDF.Location = New System.Drawing.Point(4, 22)
        Me.tbpUDF.Name = "tbpUDF"
        Me.tbpUDF.Size = New System.Drawing.Size(465, 164)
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
        Me.udfValues.Size = New System.Drawing.Size(456, 158)
        Me.udfValues.TabIndex = 0
        '
        'tbpOptions
        '
        Me.tbpOptions.Controls.Add(Me.grpDeleteAction)
        Me.tbpOptions.Controls.Add(Me.grpTransferStyle)
        Me.tbpOptions.Controls.Add(Me.chkIsRoughBook)
        Me.tbpOptions.Location = New System.Drawing.Point(4, 22)
        Me.tbpOptions.Name = "tbpOptions"
        Me.tbpOptions.Size = New System.Drawing.Size(465, 164)
        Me.tbpOptions.TabIndex = 3
        Me.tbpOptions.Tag = "@OPTIONS"
        Me.tbpOptions.Text = "Options"
        Me.tbpOptions.UseVisualStyleBackColor = True
        '
        'grpDeleteAction
        '
        Me.grpDeleteAction.Controls.Add(Me.rdoDeleteActionPreserveLedgerData)
        Me.grpDeleteAction.Controls.Add(Me.rdoDeleteActionDeleteLedgerData)
        Me.grpDeleteAction.Location = New System.Drawing.Point(10, 89)
        Me.grpDeleteAction.Name = "grpDeleteAction"
        Me.grpDeleteAction.Size = New System.Drawing.Size(445, 49)
        Me.grpDeleteAction.TabIndex = 2
        Me.grpDeleteAction.TabStop = False
        Me.grpDeleteAction.Tag = "@BGT_ONDELETE"
        Me.grpDeleteAction.Text = "Delete Workbook Options"
        '
        'rdoDeleteActionPreserveLedgerData
        '
        Me.rdoDeleteActionPreserveLedgerData.AutoSize = True
        Me.rdoDeleteActionPreserveLedgerData.Location = New System.Drawing.Point(216, 19)
        Me.rdoDeleteActionPreserveLedgerData.Name = "rdoDeleteActionPreserveLedgerData"
        Me.rdoDeleteActionPreserveLedgerData.Size = New System.Drawing.Size(129, 17)
        Me.rdoDeleteActionPreserveLedgerData.TabIndex = 1
        Me.rdoDeleteActionPreserveLedgerData.Tag = "@BGT_DATAKEEP"
        Me.rdoDeleteActionPreserveLedgerData.Text = "Preserve Ledger Data"
        Me.rdoDeleteActionPreserveLedgerData.UseVisualStyleBackColor = True
        '
        'rdoDeleteActionDeleteLedgerData
        '
        Me.rdoDeleteActionDeleteLedgerData.AutoSize = True
        Me.rdoDeleteActionDeleteLedgerData.Checked = True
        Me.rdoDeleteActionDeleteLedgerData.Location = New System.Drawing.Point(10, 19)
        Me.rdoDeleteActionDeleteLedgerData.Name = "rdoDeleteActionDeleteLedgerData"
        Me.rdoDeleteActionDeleteLedgerData.Size = New System.Drawing.Size(118, 17)
        Me.rdoDeleteActionDeleteLedgerData.TabIndex = 0
        Me.rdoDeleteActionDeleteLedgerData.TabStop = True
        Me.rdoDeleteActionDeleteLedgerData.Tag = "@BGT_DELETEDATA"
        Me.rdoDeleteActionDeleteLedgerData.Text = "Delete Ledger Data"
        Me.rdoDeleteActionDeleteLedgerData.UseVisualStyleBackColor = True
        '
        'grpTransferStyle
        '
        Me.grpTransferStyle.Controls.Add(Me.rdoTransferStyleWriteAsTransactions)
        Me.grpTransferStyle.Controls.Add(Me.rdoTransferStyleComputeMovement)
        Me.grpTransferStyle.Location = New System.Drawing.Point(10, 34)
        Me.grpTransferStyle.Name = "grpTransferStyle"
        Me.grpTransferStyle.Size = New System.Drawing.Size(445, 49)
        Me.grpTransferStyle.TabIndex = 1
        Me.grpTransferStyle.TabStop = False
        Me.grpTransferStyle.Tag = "@BGT_TFERTYPE"
        Me.grpTransferStyle.Text = "Transfer Type"
        '
        'rdoTransferStyleWriteAsTransactions
        '
        Me.rdoTransferStyleWriteAsTransactions.AutoSize = True
        Me.rdoTransferStyleWriteAsTransactions.Location = New System.Drawing.Point(216, 19)
        Me.rdoTransferStyleWriteAsTransactions.Name = "rdoTransferStyleWriteAsTransactions"
        Me.rdoTransferStyleWriteAsTransactions.Size = New System.Drawing.Size(128, 17)
        Me.rdoTransferStyleWriteAsTransactions.TabIndex = 1
        Me.rdoTransferStyleWriteAsTransactions.Tag = "@BGT_ASIS"
        Me.rdoTransferStyleWriteAsTransactions.Text = "Write as Transactions"
        Me.rdoTransferStyleWriteAsTransactions.UseVisualStyleBackColor = True
        '
        'rdoTransferStyleComputeMovement
        '
        Me.rdoTransferStyleComputeMovement.AutoSize = True
        Me.rdoTransferStyleComputeMovement.Checked = True
        Me.rdoTransferStyleComputeMovement.Location = New System.Drawing.Point(10, 19)
        Me.rdoTransferStyleComputeMovement.Name = "rdoTransferStyleComputeMovement"
        Me.rdoTransferStyleComputeMovement.Size = New System.Drawing.Size(120, 17)
        Me.rdoTransferStyleComputeMovement.TabIndex = 0
        Me.rdoTransferStyleComputeMovement.TabStop = True
        Me.rdoTransferStyleComputeMovement.Tag = "@BGT_COMPMVMT"
        Me.rdoTransferStyleComputeMovement.Text = "Compute Movement"
        Me.rdoTransferStyleComputeMovement.UseVisualStyleBackColor = True
        '
        'chkIsRoughBook
        '
        Me.chkIsRoughBook.AutoSize = True
        Me.chkIsRoughBook.Location = New System.Drawing.Point(10, 11)
        Me.chkIsRoughBook.Name = "chkIsRoughBook"
        Me.chkIsRoughBook.Size = New System.Drawing.Size(142, 17)
        Me.chkIsRoughBook.TabIndex = 0
        Me.chkIsRoughBook.Tag = "@BGT_WRTASRBK"
        Me.chkIsRoughBook.Text = "Transfer as Rough Book"
        Me.chkIsRoughBook.UseVisualStyleBackColor = True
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
        Me.rcsRecordIndex.Location = New System.Drawing.Point(8, 366)
        Me.rcsRecordIndex.Name = "rcsRecordIndex"
        Me.rcsRecordIndex.RecordCount = 0
        Me.rcsRecordIndex.RecordCurrent = 1
        Me.rcsRecordIndex.Size = New System.Drawing.Size(340, 23)
        Me.rcsRecordIndex.TabIndex = 15
        '
        'WorkbookManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 402)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.cmdAction)
        Me.Controls.Add(Me.txtProcessingStatus)
        Me.Controls.Add(Me.txtFileStatus)
        Me.Controls.Add(Me.txtProfile)
        Me.Controls.Add(Me.txtBudgetGroup)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblProcessingStatus)
        Me.Controls.Add(Me.cmdAssistFileStatus)
        Me.Controls.Add(Me.lblFileStatus)
        Me.Controls.Add(Me.lblProfile)
        Me.Controls.Add(Me.cmdAssistProfile)
        Me.Controls.Add(Me.cmdAssistBudgetGroup)
        Me.Controls.Add(Me.lblBudgetGroup)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.rcsRecordIndex)
        Me.Controls.Add(Me.cmdAssistName)
        Me.MinimumSize = New System.Drawing.Size(496, 436)
        Me.Name = "WorkbookManager"
        Me.Text = "WorkbookManager"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcMain.ResumeLayout(False)
        Me.tbpDetail.ResumeLayout(False)
        Me.tbpDetail.PerformLayout()
        Me.tbpWorksheets.ResumeLayout(False)
        Me.tbpWorksheets.PerformLayout()
        Me.tbpDates.ResumeLayout(False)
        Me.tbpUDF.ResumeLayout(False)
        Me.tbpOptions.ResumeLayout(False)
        Me.tbpOptions.PerformLayout()
        Me.grpDeleteAction.ResumeLayout(False)
        Me.grpDeleteAction.PerformLayout()
        Me.grpTransferStyle.ResumeLayout(False)
        Me.grpTransferStyle.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
