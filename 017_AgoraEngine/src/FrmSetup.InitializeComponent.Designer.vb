Partial Class FrmSetup
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSetup))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.TxQueryTimeOut = New System.Windows.Forms.TextBox
		Me.CbDSN = New System.Windows.Forms.ComboBox
		Me.ImODBCx = New System.Windows.Forms.PictureBox
		Me.FrButtons = New System.Windows.Forms.Panel
		Me.CmTest = New System.Windows.Forms.Button
		Me.CmCancel = New System.Windows.Forms.Button
		Me.CmOK = New System.Windows.Forms.Button
		Me.CmHelp = New System.Windows.Forms.Button
		Me.CmAdd = New System.Windows.Forms.Button
		Me.ConMenuConnections = New System.Windows.Forms.ContextMenu
		Me.ConMenuAdd = New System.Windows.Forms.MenuItem
		Me.ConMenuConnectionAdd = New System.Windows.Forms.MenuItem
		Me.ConMenuDatabaseAdd = New System.Windows.Forms.MenuItem
		Me.ConMenuDatabaseAddCubeAnalysis = New System.Windows.Forms.MenuItem
		Me.ConMenuDatabaseAddTextFiles = New System.Windows.Forms.MenuItem
		Me.ConMenuDatabaseAddExcel = New System.Windows.Forms.MenuItem
		Me.ConMenuDatabaseAddMicrosoftSQL = New System.Windows.Forms.MenuItem
		Me.ConMenuDatabaseAddOracle = New System.Windows.Forms.MenuItem
		Me.ConMenuDatabaseAddMicrosoftAccess = New System.Windows.Forms.MenuItem
		Me.ConMenuDatabaseAddOther = New System.Windows.Forms.MenuItem
		Me.ConMenuDelete = New System.Windows.Forms.MenuItem
		Me.ConMenuConnectionDelete = New System.Windows.Forms.MenuItem
		Me.ConMenuConnectionTest = New System.Windows.Forms.MenuItem
		Me.CmProductArrayDelete = New System.Windows.Forms.Button
		Me.CmLanguageSettings = New System.Windows.Forms.Button
		Me.CbWork = New System.Windows.Forms.ComboBox
		Me.SSTab1 = New System.Windows.Forms.TabControl
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.LvConnections = New System.Windows.Forms.ListView
		Me.Product = New System.Windows.Forms.ColumnHeader
		Me.DSN = New System.Windows.Forms.ColumnHeader
		Me.Database = New System.Windows.Forms.ColumnHeader
		Me.Version = New System.Windows.Forms.ColumnHeader
		Me.FentenoAuthor = New System.Windows.Forms.ColumnHeader
		Me.CompileDate = New System.Windows.Forms.ColumnHeader
		Me.FentenoCode = New System.Windows.Forms.ColumnHeader
		Me.ImConnStatus = New System.Windows.Forms.ImageList(components)
		Me.FrConnectionDetails = New System.Windows.Forms.GroupBox
		Me.CkOEMtoANSI = New System.Windows.Forms.CheckBox
		Me.CmFentenoInstall = New System.Windows.Forms.Button
		Me.TxProductSubAlias = New System.Windows.Forms.TextBox
		Me.CkDSNOther = New System.Windows.Forms.CheckBox
		Me.TxAccessFile = New System.Windows.Forms.TextBox
		Me.FrProductSubIndex = New System.Windows.Forms.GroupBox
		Me.TxProductSubDescription = New System.Windows.Forms.TextBox
		Me.LbProductSubCode = New System.Windows.Forms.Label
		Me.CmOdbcLookup = New System.Windows.Forms.Button
		Me.CmFileLookup = New System.Windows.Forms.Button
		Me.CkConnectionVisible = New System.Windows.Forms.CheckBox
		Me.FrDatabase = New System.Windows.Forms.GroupBox
		Me.CbDbSelect = New System.Windows.Forms.ComboBox
		Me.CkConnectionEnable = New System.Windows.Forms.CheckBox
		Me.TxProduct = New System.Windows.Forms.TextBox
		Me.TxPassword = New System.Windows.Forms.TextBox
		Me.TxUserID = New System.Windows.Forms.TextBox
		Me.TxDatabase = New System.Windows.Forms.TextBox
		Me.LbProductAlias = New System.Windows.Forms.Label
		Me.ImProduct = New System.Windows.Forms.PictureBox
		Me._ImConnectionStatus_2 = New System.Windows.Forms.PictureBox
		Me._ImConnectionStatus_1 = New System.Windows.Forms.PictureBox
		Me._ImConnectionStatus_0 = New System.Windows.Forms.PictureBox
		Me.LbProduct = New System.Windows.Forms.Label
		Me.LbSeconds = New System.Windows.Forms.Label
		Me.LbPassword = New System.Windows.Forms.Label
		Me.LbUserID = New System.Windows.Forms.Label
		Me.LbDatabase = New System.Windows.Forms.Label
		Me.LbDSN = New System.Windows.Forms.Label
		Me.LbTimeout = New System.Windows.Forms.Label
		Me.CmTestConnection = New System.Windows.Forms.Button
		Me.FrTestConnection = New System.Windows.Forms.GroupBox
		Me.LbTestComment = New System.Windows.Forms.Label
		Me.LbTestStage = New System.Windows.Forms.Label
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
		Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage
		Me.FrEmailVIM = New System.Windows.Forms.GroupBox
		Me.txtPostOffice = New System.Windows.Forms.TextBox
		Me.FrameEmailPostOffice = New System.Windows.Forms.GroupBox
		Me.txtVIMPwd = New System.Windows.Forms.TextBox
		Me.txtVIMUserName = New System.Windows.Forms.TextBox
		Me._LbEmailPassword_0 = New System.Windows.Forms.Label
		Me._LbEmailUserName_0 = New System.Windows.Forms.Label
		Me.LbEmailPostOffice = New System.Windows.Forms.Label
		Me.FrEmailMAPI = New System.Windows.Forms.GroupBox
		Me.txtProfile = New System.Windows.Forms.TextBox
		Me.cmdAssistProfile = New System.Windows.Forms.Button
		Me.LbEmailProfile = New System.Windows.Forms.Label
		Me.FrameEmailSystem = New System.Windows.Forms.GroupBox
		Me.optLotus = New System.Windows.Forms.RadioButton
		Me.optMAPI = New System.Windows.Forms.RadioButton
		Me.optSMTP = New System.Windows.Forms.RadioButton
		Me.optVIM = New System.Windows.Forms.RadioButton
		Me._ImEmail_1 = New System.Windows.Forms.PictureBox
		Me._ImEmail_0 = New System.Windows.Forms.PictureBox
		Me.cmdTestEmail = New System.Windows.Forms.Button
		Me.FrEmailSMTP = New System.Windows.Forms.GroupBox
		Me.txtServer = New System.Windows.Forms.TextBox
		Me.FrameSMPTSettings = New System.Windows.Forms.GroupBox
		Me.txtLogon = New System.Windows.Forms.TextBox
		Me.txtPassword = New System.Windows.Forms.TextBox
		Me.txtReplyAddress = New System.Windows.Forms.TextBox
		Me._LbEmailUserName_1 = New System.Windows.Forms.Label
		Me._LbEmailPassword_1 = New System.Windows.Forms.Label
		Me.LbEmailReplayAddress = New System.Windows.Forms.Label
		Me.cmdAssistServer = New System.Windows.Forms.Button
		Me.LbSMTPServer = New System.Windows.Forms.Label
		Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage
		Me.FrFavorites = New System.Windows.Forms.GroupBox
		Me._OpFavoritesLocation_1 = New System.Windows.Forms.RadioButton
		Me._OpFavoritesLocation_0 = New System.Windows.Forms.RadioButton
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.ImForm = New System.Windows.Forms.ImageList(components)
		Me.ImConnectionStatus = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(components)
		Me.ImEmail = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(components)
		Me.LbEmailPassword = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.LbEmailUserName = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.OpFavoritesLocation = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(components)
		Me.MainMenu1 = New System.Windows.Forms.MainMenu(components)
		Me.MenuFile = New System.Windows.Forms.MenuItem
		Me.MenuNew = New System.Windows.Forms.MenuItem
		Me.MenuAddConnection = New System.Windows.Forms.MenuItem
		Me.MenuAddDB = New System.Windows.Forms.MenuItem
		Me.MenuAddDatabaseCubeAnalysis = New System.Windows.Forms.MenuItem
		Me.MenuAddDatabaseTextFiles = New System.Windows.Forms.MenuItem
		Me.MenuAddDatabaseXL = New System.Windows.Forms.MenuItem
		Me.MenuAddDatabaseMSSQL = New System.Windows.Forms.MenuItem
		Me.MenuAddDatabaseOracle = New System.Windows.Forms.MenuItem
		Me.MenuAddDatabaseMicrosoftAccess = New System.Windows.Forms.MenuItem
		Me.MenuAddDatabaseOther = New System.Windows.Forms.MenuItem
		Me.MenuFileLine1 = New System.Windows.Forms.MenuItem
		Me.MenuSave = New System.Windows.Forms.MenuItem
		Me.MenuExit = New System.Windows.Forms.MenuItem
		Me.MenuEdit = New System.Windows.Forms.MenuItem
		Me.MenuDelete = New System.Windows.Forms.MenuItem
		Me.MenuDeleteConnection = New System.Windows.Forms.MenuItem
		Me.MenuTestConnection = New System.Windows.Forms.MenuItem
		CType(Me.ImODBCx, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FrButtons.SuspendLayout()
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me.FrConnectionDetails.SuspendLayout()
		Me.FrProductSubIndex.SuspendLayout()
		Me.FrDatabase.SuspendLayout()
		CType(Me.ImProduct, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._ImConnectionStatus_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._ImConnectionStatus_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._ImConnectionStatus_0, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FrTestConnection.SuspendLayout()
		Me._SSTab1_TabPage2.SuspendLayout()
		Me.FrEmailVIM.SuspendLayout()
		Me.FrameEmailPostOffice.SuspendLayout()
		Me.FrEmailMAPI.SuspendLayout()
		Me.FrameEmailSystem.SuspendLayout()
		CType(Me._ImEmail_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._ImEmail_0, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FrEmailSMTP.SuspendLayout()
		Me.FrameSMPTSettings.SuspendLayout()
		Me._SSTab1_TabPage3.SuspendLayout()
		Me.FrFavorites.SuspendLayout()
		CType(Me.ImConnectionStatus, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImEmail, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LbEmailPassword, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LbEmailUserName, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OpFavoritesLocation, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TxQueryTimeOut
		'
		Me.TxQueryTimeOut.AcceptsReturn = True
		Me.TxQueryTimeOut.BackColor = System.Drawing.SystemColors.Window
		Me.TxQueryTimeOut.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxQueryTimeOut.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxQueryTimeOut.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxQueryTimeOut.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TxQueryTimeOut.Location = New System.Drawing.Point(168, 220)
		Me.TxQueryTimeOut.MaxLength = 4
		Me.TxQueryTimeOut.Name = "TxQueryTimeOut"
		Me.TxQueryTimeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxQueryTimeOut.Size = New System.Drawing.Size(57, 20)
		Me.TxQueryTimeOut.TabIndex = 6
		Me.TxQueryTimeOut.Tag = "//H@TIME_OUT_TIP"
		Me.TxQueryTimeOut.Text = "999"
		Me.ToolTip1.SetToolTip(Me.TxQueryTimeOut, "Long SQL queries may time out,  usually 120 seconds is long enough for most queri" & _
				"es.")
		'
		'CbDSN
		'
		Me.CbDSN.BackColor = System.Drawing.SystemColors.Window
		Me.CbDSN.Cursor = System.Windows.Forms.Cursors.Default
		Me.CbDSN.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CbDSN.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CbDSN.Location = New System.Drawing.Point(168, 120)
		Me.CbDSN.Name = "CbDSN"
		Me.CbDSN.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CbDSN.Size = New System.Drawing.Size(281, 22)
		Me.CbDSN.Sorted = True
		Me.CbDSN.TabIndex = 2
		Me.CbDSN.Tag = "//H@DSN_TIP"
		Me.ToolTip1.SetToolTip(Me.CbDSN, "Make sure the DSN entry exists in the ODBC Data Source Administrator first.")
		'
		'ImODBCx
		'
		Me.ImODBCx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.ImODBCx.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImODBCx.Image = CType(resources.GetObject("ImODBCx.Image"), System.Drawing.Image)
		Me.ImODBCx.Location = New System.Drawing.Point(416, 16)
		Me.ImODBCx.Name = "ImODBCx"
		Me.ImODBCx.Size = New System.Drawing.Size(40, 40)
		Me.ImODBCx.TabIndex = 0
		Me.ImODBCx.TabStop = False
		Me.ImODBCx.Tag = "//H@ODBC_ADMIN"
		Me.ToolTip1.SetToolTip(Me.ImODBCx, "ODBC Data Source Administrator")
		'
		'FrButtons
		'
		Me.FrButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FrButtons.BackColor = System.Drawing.SystemColors.Control
		Me.FrButtons.Controls.Add(Me.CmTest)
		Me.FrButtons.Controls.Add(Me.CmCancel)
		Me.FrButtons.Controls.Add(Me.CmOK)
		Me.FrButtons.Controls.Add(Me.CmHelp)
		Me.FrButtons.Controls.Add(Me.CmAdd)
		Me.FrButtons.Controls.Add(Me.CmProductArrayDelete)
		Me.FrButtons.Controls.Add(Me.CmLanguageSettings)
		Me.FrButtons.Cursor = System.Windows.Forms.Cursors.Default
		Me.FrButtons.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrButtons.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrButtons.Location = New System.Drawing.Point(712, 8)
		Me.FrButtons.Name = "FrButtons"
		Me.FrButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrButtons.Size = New System.Drawing.Size(128, 385)
		Me.FrButtons.TabIndex = 68
		'
		'CmTest
		'
		Me.CmTest.BackColor = System.Drawing.SystemColors.Control
		Me.CmTest.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmTest.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmTest.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmTest.Location = New System.Drawing.Point(7, 216)
		Me.CmTest.Name = "CmTest"
		Me.CmTest.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmTest.Size = New System.Drawing.Size(113, 25)
		Me.CmTest.TabIndex = 75
		Me.CmTest.Tag = "@TEST_CONNECT &T"
		Me.CmTest.Text = "&Test Connection"
		Me.CmTest.UseVisualStyleBackColor = False
		'
		'CmCancel
		'
		Me.CmCancel.BackColor = System.Drawing.SystemColors.Control
		Me.CmCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmCancel.Location = New System.Drawing.Point(7, 40)
		Me.CmCancel.Name = "CmCancel"
		Me.CmCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmCancel.Size = New System.Drawing.Size(113, 25)
		Me.CmCancel.TabIndex = 74
		Me.CmCancel.Tag = "@CANCEL&"
		Me.CmCancel.Text = "&Cancel"
		Me.CmCancel.UseVisualStyleBackColor = False
		'
		'CmOK
		'
		Me.CmOK.BackColor = System.Drawing.SystemColors.Control
		Me.CmOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmOK.Location = New System.Drawing.Point(7, 8)
		Me.CmOK.Name = "CmOK"
		Me.CmOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmOK.Size = New System.Drawing.Size(113, 25)
		Me.CmOK.TabIndex = 73
		Me.CmOK.Tag = "@SAVE&"
		Me.CmOK.Text = "&Save"
		Me.CmOK.UseVisualStyleBackColor = False
		'
		'CmHelp
		'
		Me.CmHelp.BackColor = System.Drawing.SystemColors.Control
		Me.CmHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmHelp.DialogResult = System.Windows.Forms.DialogResult.None
		Me.CmHelp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmHelp.Location = New System.Drawing.Point(7, 80)
		Me.CmHelp.Name = "CmHelp"
		Me.CmHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmHelp.Size = New System.Drawing.Size(113, 25)
		Me.CmHelp.TabIndex = 72
		Me.CmHelp.Tag = "@HELP&"
		Me.CmHelp.Text = "&Help"
		Me.CmHelp.UseVisualStyleBackColor = False
		'
		'CmAdd
		'
		Me.CmAdd.BackColor = System.Drawing.SystemColors.Control
		Me.CmAdd.ContextMenu = Me.ConMenuConnections
		Me.CmAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmAdd.Location = New System.Drawing.Point(7, 280)
		Me.CmAdd.Name = "CmAdd"
		Me.CmAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmAdd.Size = New System.Drawing.Size(113, 25)
		Me.CmAdd.TabIndex = 71
		Me.CmAdd.Tag = "@ADD&"
		Me.CmAdd.Text = "&Add"
		Me.CmAdd.UseVisualStyleBackColor = False
		Me.CmAdd.Visible = False
		'
		'ConMenuConnections
		'
		Me.ConMenuConnections.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ConMenuAdd, Me.ConMenuDelete, Me.ConMenuConnectionTest})
		'
		'ConMenuAdd
		'
		Me.ConMenuAdd.Index = 0
		Me.ConMenuAdd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ConMenuConnectionAdd, Me.ConMenuDatabaseAdd})
		Me.ConMenuAdd.Tag = "@NEW&"
		Me.ConMenuAdd.Text = "@NEW"
		'
		'ConMenuConnectionAdd
		'
		Me.ConMenuConnectionAdd.Index = 0
		Me.ConMenuConnectionAdd.Tag = "@MENU_CONNECT"
		Me.ConMenuConnectionAdd.Text = "@MENU_CONNECT"
		'
		'ConMenuDatabaseAdd
		'
		Me.ConMenuDatabaseAdd.Index = 1
		Me.ConMenuDatabaseAdd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ConMenuDatabaseAddCubeAnalysis, Me.ConMenuDatabaseAddTextFiles, Me.ConMenuDatabaseAddExcel, Me.ConMenuDatabaseAddMicrosoftSQL, Me.ConMenuDatabaseAddOracle, Me.ConMenuDatabaseAddMicrosoftAccess, Me.ConMenuDatabaseAddOther})
		Me.ConMenuDatabaseAdd.Tag = "@DATABASE"
		Me.ConMenuDatabaseAdd.Text = "@DATABASE"
		'
		'ConMenuDatabaseAddCubeAnalysis
		'
		Me.ConMenuDatabaseAddCubeAnalysis.Index = 0
		Me.ConMenuDatabaseAddCubeAnalysis.Tag = "@CUBE_OLAP"
		Me.ConMenuDatabaseAddCubeAnalysis.Text = "@CUBE_OLAP"
		'
		'ConMenuDatabaseAddTextFiles
		'
		Me.ConMenuDatabaseAddTextFiles.Index = 1
		Me.ConMenuDatabaseAddTextFiles.Tag = "@SQL_TEXT"
		Me.ConMenuDatabaseAddTextFiles.Text = "@SQL_TEXT"
		'
		'ConMenuDatabaseAddExcel
		'
		Me.ConMenuDatabaseAddExcel.Index = 2
		Me.ConMenuDatabaseAddExcel.Tag = "@EXCEL_WBOOK"
		Me.ConMenuDatabaseAddExcel.Text = "@EXCEL_WBOOK"
		'
		'ConMenuDatabaseAddMicrosoftSQL
		'
		Me.ConMenuDatabaseAddMicrosoftSQL.Index = 3
		Me.ConMenuDatabaseAddMicrosoftSQL.Tag = "@MS_SQL"
		Me.ConMenuDatabaseAddMicrosoftSQL.Text = "@MS_SQL"
		'
		'ConMenuDatabaseAddOracle
		'
		Me.ConMenuDatabaseAddOracle.Index = 4
		Me.ConMenuDatabaseAddOracle.Tag = "Oracle"
		Me.ConMenuDatabaseAddOracle.Text = "Oracle"
		'
		'ConMenuDatabaseAddMicrosoftAccess
		'
		Me.ConMenuDatabaseAddMicrosoftAccess.Index = 5
		Me.ConMenuDatabaseAddMicrosoftAccess.Tag = "@MS_ACCESS"
		Me.ConMenuDatabaseAddMicrosoftAccess.Text = "@MS_ACCESS"
		'
		'ConMenuDatabaseAddOther
		'
		Me.ConMenuDatabaseAddOther.Index = 6
		Me.ConMenuDatabaseAddOther.Tag = "@OTHER"
		Me.ConMenuDatabaseAddOther.Text = "@OTHER"
		'
		'ConMenuDelete
		'
		Me.ConMenuDelete.Index = 1
		Me.ConMenuDelete.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ConMenuConnectionDelete})
		Me.ConMenuDelete.Tag = "@DELETE"
		Me.ConMenuDelete.Text = "@DELETE"
		'
		'ConMenuConnectionDelete
		'
		Me.ConMenuConnectionDelete.Index = 0
		Me.ConMenuConnectionDelete.Tag = "@MENU_CONNECT"
		Me.ConMenuConnectionDelete.Text = "@MENU_CONNECT"
		'
		'ConMenuConnectionTest
		'
		Me.ConMenuConnectionTest.Index = 2
		Me.ConMenuConnectionTest.Tag = "@TEST_CONNECT"
		Me.ConMenuConnectionTest.Text = "@TEST_CONNECT"
		'
		'CmProductArrayDelete
		'
		Me.CmProductArrayDelete.BackColor = System.Drawing.SystemColors.Control
		Me.CmProductArrayDelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmProductArrayDelete.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmProductArrayDelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmProductArrayDelete.Location = New System.Drawing.Point(7, 312)
		Me.CmProductArrayDelete.Name = "CmProductArrayDelete"
		Me.CmProductArrayDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmProductArrayDelete.Size = New System.Drawing.Size(113, 25)
		Me.CmProductArrayDelete.TabIndex = 70
		Me.CmProductArrayDelete.Tag = "@DELETE&"
		Me.CmProductArrayDelete.Text = "&Delete"
		Me.CmProductArrayDelete.UseVisualStyleBackColor = False
		Me.CmProductArrayDelete.Visible = False
		'
		'CmLanguageSettings
		'
		Me.CmLanguageSettings.BackColor = System.Drawing.SystemColors.Control
		Me.CmLanguageSettings.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmLanguageSettings.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmLanguageSettings.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmLanguageSettings.Location = New System.Drawing.Point(7, 120)
		Me.CmLanguageSettings.Name = "CmLanguageSettings"
		Me.CmLanguageSettings.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmLanguageSettings.Size = New System.Drawing.Size(113, 25)
		Me.CmLanguageSettings.TabIndex = 69
		Me.CmLanguageSettings.Tag = "@LANGUAGES &L//H@LANGUAGE_SET"
		Me.CmLanguageSettings.Text = "&Languages"
		Me.CmLanguageSettings.UseVisualStyleBackColor = False
		Me.CmLanguageSettings.Visible = False
		'
		'CbWork
		'
		Me.CbWork.BackColor = System.Drawing.SystemColors.Window
		Me.CbWork.Cursor = System.Windows.Forms.Cursors.Default
		Me.CbWork.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CbWork.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CbWork.Location = New System.Drawing.Point(720, 456)
		Me.CbWork.Name = "CbWork"
		Me.CbWork.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CbWork.Size = New System.Drawing.Size(112, 22)
		Me.CbWork.TabIndex = 17
		Me.CbWork.Text = "WorkCombo"
		Me.CbWork.Visible = False
		'
		'SSTab1
		'
		Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
		Me.SSTab1.Controls.Add(Me.TabPage1)
		Me.SSTab1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ImageList = Me.ImForm
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab1.Location = New System.Drawing.Point(8, 8)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(703, 496)
		Me.SSTab1.TabIndex = 8
		Me.SSTab1.Tag = "//0@CONNECT_DETAIL//2@EMAIL//3@OTHER"
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.LvConnections)
		Me._SSTab1_TabPage0.Controls.Add(Me.FrConnectionDetails)
		Me._SSTab1_TabPage0.Controls.Add(Me.CmTestConnection)
		Me._SSTab1_TabPage0.Controls.Add(Me.FrTestConnection)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(695, 470)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Tag = "@CONNECT_DETAIL"
		Me._SSTab1_TabPage0.Text = "Connection Details"
		'
		'LvConnections
		'
		Me.LvConnections.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.LvConnections.CheckBoxes = True
		Me.LvConnections.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Product, Me.DSN, Me.Database, Me.Version, Me.FentenoAuthor, Me.CompileDate, Me.FentenoCode})
		Me.LvConnections.ContextMenu = Me.ConMenuConnections
		Me.LvConnections.FullRowSelect = True
		Me.LvConnections.GridLines = True
		Me.LvConnections.Location = New System.Drawing.Point(9, 11)
		Me.LvConnections.Name = "LvConnections"
		Me.LvConnections.Size = New System.Drawing.Size(669, 188)
		Me.LvConnections.SmallImageList = Me.ImConnStatus
		Me.LvConnections.TabIndex = 23
		Me.LvConnections.UseCompatibleStateImageBehavior = False
		Me.LvConnections.View = System.Windows.Forms.View.Details
		'
		'Product
		'
		Me.Product.Text = "@PRODUCT"
		Me.Product.Width = 200
		'
		'DSN
		'
		Me.DSN.Text = "@DSN"
		Me.DSN.Width = 120
		'
		'Database
		'
		Me.Database.Text = "@DATABASE"
		Me.Database.Width = 100
		'
		'Version
		'
		Me.Version.Text = "@VERSION"
		Me.Version.Width = 65
		'
		'FentenoAuthor
		'
		Me.FentenoAuthor.Text = "@FENTENO_AUTHOR"
		Me.FentenoAuthor.Width = 100
		'
		'CompileDate
		'
		Me.CompileDate.Text = "@DATE"
		Me.CompileDate.Width = 80
		'
		'FentenoCode
		'
		Me.FentenoCode.Text = "@FENTENO_CODE"
		Me.FentenoCode.Width = 100
		'
		'ImConnStatus
		'
		Me.ImConnStatus.ImageStream = CType(resources.GetObject("ImConnStatus.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImConnStatus.TransparentColor = System.Drawing.Color.Transparent
		Me.ImConnStatus.Images.SetKeyName(0, "")
		Me.ImConnStatus.Images.SetKeyName(1, "")
		Me.ImConnStatus.Images.SetKeyName(2, "")
		'
		'FrConnectionDetails
		'
		Me.FrConnectionDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FrConnectionDetails.BackColor = System.Drawing.SystemColors.Control
		Me.FrConnectionDetails.Controls.Add(Me.CkOEMtoANSI)
		Me.FrConnectionDetails.Controls.Add(Me.CmFentenoInstall)
		Me.FrConnectionDetails.Controls.Add(Me.TxProductSubAlias)
		Me.FrConnectionDetails.Controls.Add(Me.CkDSNOther)
		Me.FrConnectionDetails.Controls.Add(Me.TxAccessFile)
		Me.FrConnectionDetails.Controls.Add(Me.FrProductSubIndex)
		Me.FrConnectionDetails.Controls.Add(Me.CmOdbcLookup)
		Me.FrConnectionDetails.Controls.Add(Me.CmFileLookup)
		Me.FrConnectionDetails.Controls.Add(Me.CkConnectionVisible)
		Me.FrConnectionDetails.Controls.Add(Me.FrDatabase)
		Me.FrConnectionDetails.Controls.Add(Me.CkConnectionEnable)
		Me.FrConnectionDetails.Controls.Add(Me.TxProduct)
		Me.FrConnectionDetails.Controls.Add(Me.TxPassword)
		Me.FrConnectionDetails.Controls.Add(Me.TxUserID)
		Me.FrConnectionDetails.Controls.Add(Me.TxDatabase)
		Me.FrConnectionDetails.Controls.Add(Me.TxQueryTimeOut)
		Me.FrConnectionDetails.Controls.Add(Me.CbDSN)
		Me.FrConnectionDetails.Controls.Add(Me.LbProductAlias)
		Me.FrConnectionDetails.Controls.Add(Me.ImProduct)
		Me.FrConnectionDetails.Controls.Add(Me._ImConnectionStatus_2)
		Me.FrConnectionDetails.Controls.Add(Me._ImConnectionStatus_1)
		Me.FrConnectionDetails.Controls.Add(Me._ImConnectionStatus_0)
		Me.FrConnectionDetails.Controls.Add(Me.LbProduct)
		Me.FrConnectionDetails.Controls.Add(Me.LbSeconds)
		Me.FrConnectionDetails.Controls.Add(Me.LbPassword)
		Me.FrConnectionDetails.Controls.Add(Me.LbUserID)
		Me.FrConnectionDetails.Controls.Add(Me.LbDatabase)
		Me.FrConnectionDetails.Controls.Add(Me.LbDSN)
		Me.FrConnectionDetails.Controls.Add(Me.LbTimeout)
		Me.FrConnectionDetails.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrConnectionDetails.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrConnectionDetails.Location = New System.Drawing.Point(7, 208)
		Me.FrConnectionDetails.Name = "FrConnectionDetails"
		Me.FrConnectionDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrConnectionDetails.Size = New System.Drawing.Size(672, 249)
		Me.FrConnectionDetails.TabIndex = 9
		Me.FrConnectionDetails.TabStop = False
		Me.FrConnectionDetails.Tag = "@CONNECT_DETAIL"
		Me.FrConnectionDetails.Text = "Connection Details"
		'
		'CkOEMtoANSI
		'
		Me.CkOEMtoANSI.Location = New System.Drawing.Point(328, 224)
		Me.CkOEMtoANSI.Name = "CkOEMtoANSI"
		Me.CkOEMtoANSI.Size = New System.Drawing.Size(120, 16)
		Me.CkOEMtoANSI.TabIndex = 72
		Me.CkOEMtoANSI.Tag = "@OEM_TO_ANSII//H@OEM_TO_ANSIITP"
		Me.CkOEMtoANSI.Text = "OEM to ANSI"
		'
		'CmFentenoInstall
		'
		Me.CmFentenoInstall.BackColor = System.Drawing.SystemColors.Control
		Me.CmFentenoInstall.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmFentenoInstall.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmFentenoInstall.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmFentenoInstall.Location = New System.Drawing.Point(486, 160)
		Me.CmFentenoInstall.Name = "CmFentenoInstall"
		Me.CmFentenoInstall.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmFentenoInstall.Size = New System.Drawing.Size(177, 25)
		Me.CmFentenoInstall.TabIndex = 67
		Me.CmFentenoInstall.Tag = "@INSTALL&"
		Me.CmFentenoInstall.Text = "&Install"
		Me.CmFentenoInstall.UseVisualStyleBackColor = False
		Me.CmFentenoInstall.Visible = False
		'
		'TxProductSubAlias
		'
		Me.TxProductSubAlias.AcceptsReturn = True
		Me.TxProductSubAlias.BackColor = System.Drawing.SystemColors.Window
		Me.TxProductSubAlias.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxProductSubAlias.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxProductSubAlias.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxProductSubAlias.Location = New System.Drawing.Point(168, 56)
		Me.TxProductSubAlias.MaxLength = 10
		Me.TxProductSubAlias.Name = "TxProductSubAlias"
		Me.TxProductSubAlias.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxProductSubAlias.Size = New System.Drawing.Size(281, 20)
		Me.TxProductSubAlias.TabIndex = 65
		'
		'CkDSNOther
		'
		Me.CkDSNOther.BackColor = System.Drawing.SystemColors.Control
		Me.CkDSNOther.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkDSNOther.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CkDSNOther.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkDSNOther.Location = New System.Drawing.Point(464, 224)
		Me.CkDSNOther.Name = "CkDSNOther"
		Me.CkDSNOther.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkDSNOther.Size = New System.Drawing.Size(120, 17)
		Me.CkDSNOther.TabIndex = 61
		Me.CkDSNOther.Text = "OTHER DSN"
		Me.CkDSNOther.UseVisualStyleBackColor = False
		'
		'TxAccessFile
		'
		Me.TxAccessFile.AcceptsReturn = True
		Me.TxAccessFile.BackColor = System.Drawing.SystemColors.Window
		Me.TxAccessFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxAccessFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxAccessFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxAccessFile.Location = New System.Drawing.Point(168, 104)
		Me.TxAccessFile.MaxLength = 0
		Me.TxAccessFile.Name = "TxAccessFile"
		Me.TxAccessFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxAccessFile.Size = New System.Drawing.Size(281, 20)
		Me.TxAccessFile.TabIndex = 59
		Me.TxAccessFile.Visible = False
		'
		'FrProductSubIndex
		'
		Me.FrProductSubIndex.BackColor = System.Drawing.SystemColors.Control
		Me.FrProductSubIndex.Controls.Add(Me.TxProductSubDescription)
		Me.FrProductSubIndex.Controls.Add(Me.LbProductSubCode)
		Me.FrProductSubIndex.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrProductSubIndex.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrProductSubIndex.Location = New System.Drawing.Point(8, 80)
		Me.FrProductSubIndex.Name = "FrProductSubIndex"
		Me.FrProductSubIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrProductSubIndex.Size = New System.Drawing.Size(385, 19)
		Me.FrProductSubIndex.TabIndex = 56
		Me.FrProductSubIndex.TabStop = False
		'
		'TxProductSubDescription
		'
		Me.TxProductSubDescription.AcceptsReturn = True
		Me.TxProductSubDescription.BackColor = System.Drawing.SystemColors.Window
		Me.TxProductSubDescription.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxProductSubDescription.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxProductSubDescription.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxProductSubDescription.Location = New System.Drawing.Point(160, 0)
		Me.TxProductSubDescription.MaxLength = 10
		Me.TxProductSubDescription.Name = "TxProductSubDescription"
		Me.TxProductSubDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxProductSubDescription.Size = New System.Drawing.Size(73, 20)
		Me.TxProductSubDescription.TabIndex = 57
		'
		'LbProductSubCode
		'
		Me.LbProductSubCode.AutoSize = True
		Me.LbProductSubCode.BackColor = System.Drawing.SystemColors.Control
		Me.LbProductSubCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbProductSubCode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbProductSubCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbProductSubCode.Location = New System.Drawing.Point(8, 3)
		Me.LbProductSubCode.Name = "LbProductSubCode"
		Me.LbProductSubCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbProductSubCode.Size = New System.Drawing.Size(36, 14)
		Me.LbProductSubCode.TabIndex = 58
		Me.LbProductSubCode.Tag = "@CODE"
		Me.LbProductSubCode.Text = "Code"
		'
		'CmOdbcLookup
		'
		Me.CmOdbcLookup.BackColor = System.Drawing.SystemColors.Control
		Me.CmOdbcLookup.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmOdbcLookup.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmOdbcLookup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmOdbcLookup.Location = New System.Drawing.Point(448, 120)
		Me.CmOdbcLookup.Name = "CmOdbcLookup"
		Me.CmOdbcLookup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmOdbcLookup.Size = New System.Drawing.Size(25, 19)
		Me.CmOdbcLookup.TabIndex = 55
		Me.CmOdbcLookup.Text = "..."
		Me.CmOdbcLookup.UseVisualStyleBackColor = False
		'
		'CmFileLookup
		'
		Me.CmFileLookup.BackColor = System.Drawing.SystemColors.Control
		Me.CmFileLookup.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmFileLookup.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmFileLookup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmFileLookup.Location = New System.Drawing.Point(448, 145)
		Me.CmFileLookup.Name = "CmFileLookup"
		Me.CmFileLookup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmFileLookup.Size = New System.Drawing.Size(25, 19)
		Me.CmFileLookup.TabIndex = 53
		Me.CmFileLookup.Text = "..."
		Me.CmFileLookup.UseVisualStyleBackColor = False
		'
		'CkConnectionVisible
		'
		Me.CkConnectionVisible.BackColor = System.Drawing.SystemColors.Control
		Me.CkConnectionVisible.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkConnectionVisible.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CkConnectionVisible.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkConnectionVisible.Location = New System.Drawing.Point(464, 200)
		Me.CkConnectionVisible.Name = "CkConnectionVisible"
		Me.CkConnectionVisible.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkConnectionVisible.Size = New System.Drawing.Size(145, 17)
		Me.CkConnectionVisible.TabIndex = 52
		Me.CkConnectionVisible.Text = "Visible"
		Me.CkConnectionVisible.UseVisualStyleBackColor = False
		Me.CkConnectionVisible.Visible = False
		'
		'FrDatabase
		'
		Me.FrDatabase.BackColor = System.Drawing.SystemColors.Control
		Me.FrDatabase.Controls.Add(Me.CbDbSelect)
		Me.FrDatabase.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrDatabase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrDatabase.Location = New System.Drawing.Point(485, 96)
		Me.FrDatabase.Name = "FrDatabase"
		Me.FrDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrDatabase.Size = New System.Drawing.Size(177, 57)
		Me.FrDatabase.TabIndex = 51
		Me.FrDatabase.TabStop = False
		Me.FrDatabase.Tag = "@DATABASE"
		Me.FrDatabase.Text = "Database"
		'
		'CbDbSelect
		'
		Me.CbDbSelect.BackColor = System.Drawing.SystemColors.Window
		Me.CbDbSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.CbDbSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CbDbSelect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CbDbSelect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CbDbSelect.Location = New System.Drawing.Point(8, 23)
		Me.CbDbSelect.Name = "CbDbSelect"
		Me.CbDbSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CbDbSelect.Size = New System.Drawing.Size(161, 22)
		Me.CbDbSelect.TabIndex = 60
		'
		'CkConnectionEnable
		'
		Me.CkConnectionEnable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CkConnectionEnable.BackColor = System.Drawing.SystemColors.Control
		Me.CkConnectionEnable.Cursor = System.Windows.Forms.Cursors.Default
		Me.CkConnectionEnable.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CkConnectionEnable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CkConnectionEnable.Location = New System.Drawing.Point(19, 17)
		Me.CkConnectionEnable.Name = "CkConnectionEnable"
		Me.CkConnectionEnable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CkConnectionEnable.Size = New System.Drawing.Size(109, 17)
		Me.CkConnectionEnable.TabIndex = 7
		Me.CkConnectionEnable.Tag = "@ENABLE"
		Me.CkConnectionEnable.Text = "Enable"
		Me.CkConnectionEnable.UseVisualStyleBackColor = False
		'
		'TxProduct
		'
		Me.TxProduct.AcceptsReturn = True
		Me.TxProduct.BackColor = System.Drawing.SystemColors.Window
		Me.TxProduct.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxProduct.Enabled = False
		Me.TxProduct.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxProduct.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxProduct.Location = New System.Drawing.Point(168, 32)
		Me.TxProduct.MaxLength = 0
		Me.TxProduct.Name = "TxProduct"
		Me.TxProduct.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxProduct.Size = New System.Drawing.Size(281, 20)
		Me.TxProduct.TabIndex = 1
		'
		'TxPassword
		'
		Me.TxPassword.AcceptsReturn = True
		Me.TxPassword.BackColor = System.Drawing.SystemColors.Window
		Me.TxPassword.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxPassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxPassword.Location = New System.Drawing.Point(168, 197)
		Me.TxPassword.MaxLength = 0
		Me.TxPassword.Name = "TxPassword"
		Me.TxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.TxPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxPassword.Size = New System.Drawing.Size(281, 20)
		Me.TxPassword.TabIndex = 5
		'
		'TxUserID
		'
		Me.TxUserID.AcceptsReturn = True
		Me.TxUserID.BackColor = System.Drawing.SystemColors.Window
		Me.TxUserID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxUserID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxUserID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxUserID.Location = New System.Drawing.Point(168, 173)
		Me.TxUserID.MaxLength = 0
		Me.TxUserID.Name = "TxUserID"
		Me.TxUserID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxUserID.Size = New System.Drawing.Size(281, 20)
		Me.TxUserID.TabIndex = 4
		'
		'TxDatabase
		'
		Me.TxDatabase.AcceptsReturn = True
		Me.TxDatabase.BackColor = System.Drawing.SystemColors.Window
		Me.TxDatabase.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxDatabase.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxDatabase.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxDatabase.Location = New System.Drawing.Point(168, 145)
		Me.TxDatabase.MaxLength = 0
		Me.TxDatabase.Name = "TxDatabase"
		Me.TxDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxDatabase.Size = New System.Drawing.Size(281, 20)
		Me.TxDatabase.TabIndex = 3
		'
		'LbProductAlias
		'
		Me.LbProductAlias.AutoSize = True
		Me.LbProductAlias.BackColor = System.Drawing.SystemColors.Control
		Me.LbProductAlias.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbProductAlias.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbProductAlias.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbProductAlias.Location = New System.Drawing.Point(16, 59)
		Me.LbProductAlias.Name = "LbProductAlias"
		Me.LbProductAlias.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbProductAlias.Size = New System.Drawing.Size(31, 14)
		Me.LbProductAlias.TabIndex = 66
		Me.LbProductAlias.Tag = "@ALIAS"
		Me.LbProductAlias.Text = "Alias"
		'
		'ImProduct
		'
		Me.ImProduct.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImProduct.Location = New System.Drawing.Point(464, 20)
		Me.ImProduct.Name = "ImProduct"
		Me.ImProduct.Size = New System.Drawing.Size(33, 33)
		Me.ImProduct.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.ImProduct.TabIndex = 68
		Me.ImProduct.TabStop = False
		'
		'_ImConnectionStatus_2
		'
		Me._ImConnectionStatus_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._ImConnectionStatus_2.Image = CType(resources.GetObject("_ImConnectionStatus_2.Image"), System.Drawing.Image)
		Me.ImConnectionStatus.SetIndex(Me._ImConnectionStatus_2, CType(2, Short))
		Me._ImConnectionStatus_2.Location = New System.Drawing.Point(627, 20)
		Me._ImConnectionStatus_2.Name = "_ImConnectionStatus_2"
		Me._ImConnectionStatus_2.Size = New System.Drawing.Size(32, 32)
		Me._ImConnectionStatus_2.TabIndex = 69
		Me._ImConnectionStatus_2.TabStop = False
		Me._ImConnectionStatus_2.Tag = "//H@FAILED"
		Me._ImConnectionStatus_2.Visible = False
		'
		'_ImConnectionStatus_1
		'
		Me._ImConnectionStatus_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._ImConnectionStatus_1.Image = CType(resources.GetObject("_ImConnectionStatus_1.Image"), System.Drawing.Image)
		Me.ImConnectionStatus.SetIndex(Me._ImConnectionStatus_1, CType(1, Short))
		Me._ImConnectionStatus_1.Location = New System.Drawing.Point(627, 20)
		Me._ImConnectionStatus_1.Name = "_ImConnectionStatus_1"
		Me._ImConnectionStatus_1.Size = New System.Drawing.Size(32, 32)
		Me._ImConnectionStatus_1.TabIndex = 70
		Me._ImConnectionStatus_1.TabStop = False
		Me._ImConnectionStatus_1.Tag = "//H@SUCCESSFUL"
		Me._ImConnectionStatus_1.Visible = False
		'
		'_ImConnectionStatus_0
		'
		Me._ImConnectionStatus_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._ImConnectionStatus_0.Image = CType(resources.GetObject("_ImConnectionStatus_0.Image"), System.Drawing.Image)
		Me.ImConnectionStatus.SetIndex(Me._ImConnectionStatus_0, CType(0, Short))
		Me._ImConnectionStatus_0.Location = New System.Drawing.Point(627, 20)
		Me._ImConnectionStatus_0.Name = "_ImConnectionStatus_0"
		Me._ImConnectionStatus_0.Size = New System.Drawing.Size(32, 32)
		Me._ImConnectionStatus_0.TabIndex = 71
		Me._ImConnectionStatus_0.TabStop = False
		Me._ImConnectionStatus_0.Tag = "//H@TEST_CONNECT"
		Me._ImConnectionStatus_0.Visible = False
		'
		'LbProduct
		'
		Me.LbProduct.AutoSize = True
		Me.LbProduct.BackColor = System.Drawing.SystemColors.Control
		Me.LbProduct.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbProduct.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbProduct.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbProduct.Location = New System.Drawing.Point(16, 36)
		Me.LbProduct.Name = "LbProduct"
		Me.LbProduct.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbProduct.Size = New System.Drawing.Size(44, 14)
		Me.LbProduct.TabIndex = 18
		Me.LbProduct.Tag = "@PRODUCT"
		Me.LbProduct.Text = "Product"
		'
		'LbSeconds
		'
		Me.LbSeconds.AutoSize = True
		Me.LbSeconds.BackColor = System.Drawing.SystemColors.Control
		Me.LbSeconds.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbSeconds.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbSeconds.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbSeconds.Location = New System.Drawing.Point(232, 223)
		Me.LbSeconds.Name = "LbSeconds"
		Me.LbSeconds.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbSeconds.Size = New System.Drawing.Size(49, 14)
		Me.LbSeconds.TabIndex = 15
		Me.LbSeconds.Tag = "@SECONDS"
		Me.LbSeconds.Text = "seconds"
		'
		'LbPassword
		'
		Me.LbPassword.AutoSize = True
		Me.LbPassword.BackColor = System.Drawing.SystemColors.Control
		Me.LbPassword.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbPassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbPassword.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbPassword.Location = New System.Drawing.Point(16, 200)
		Me.LbPassword.Name = "LbPassword"
		Me.LbPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbPassword.Size = New System.Drawing.Size(57, 14)
		Me.LbPassword.TabIndex = 14
		Me.LbPassword.Tag = "@PASSWORD"
		Me.LbPassword.Text = "Password"
		'
		'LbUserID
		'
		Me.LbUserID.AutoSize = True
		Me.LbUserID.BackColor = System.Drawing.SystemColors.Control
		Me.LbUserID.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbUserID.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbUserID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbUserID.Location = New System.Drawing.Point(16, 176)
		Me.LbUserID.Name = "LbUserID"
		Me.LbUserID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbUserID.Size = New System.Drawing.Size(46, 14)
		Me.LbUserID.TabIndex = 13
		Me.LbUserID.Tag = "@USERID"
		Me.LbUserID.Text = "User ID"
		'
		'LbDatabase
		'
		Me.LbDatabase.AutoSize = True
		Me.LbDatabase.BackColor = System.Drawing.SystemColors.Control
		Me.LbDatabase.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbDatabase.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbDatabase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbDatabase.Location = New System.Drawing.Point(16, 148)
		Me.LbDatabase.Name = "LbDatabase"
		Me.LbDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbDatabase.Size = New System.Drawing.Size(53, 14)
		Me.LbDatabase.TabIndex = 12
		Me.LbDatabase.Tag = "@DB"
		Me.LbDatabase.Text = "Database"
		'
		'LbDSN
		'
		Me.LbDSN.AutoSize = True
		Me.LbDSN.BackColor = System.Drawing.SystemColors.Control
		Me.LbDSN.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbDSN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbDSN.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbDSN.Location = New System.Drawing.Point(16, 124)
		Me.LbDSN.Name = "LbDSN"
		Me.LbDSN.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbDSN.Size = New System.Drawing.Size(106, 14)
		Me.LbDSN.TabIndex = 11
		Me.LbDSN.Tag = "@DSN"
		Me.LbDSN.Text = "Data Source Name"
		'
		'LbTimeout
		'
		Me.LbTimeout.AutoSize = True
		Me.LbTimeout.BackColor = System.Drawing.SystemColors.Control
		Me.LbTimeout.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbTimeout.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbTimeout.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbTimeout.Location = New System.Drawing.Point(16, 223)
		Me.LbTimeout.Name = "LbTimeout"
		Me.LbTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbTimeout.Size = New System.Drawing.Size(49, 14)
		Me.LbTimeout.TabIndex = 10
		Me.LbTimeout.Tag = "@TIME_OUT"
		Me.LbTimeout.Text = "Time Out"
		'
		'CmTestConnection
		'
		Me.CmTestConnection.BackColor = System.Drawing.SystemColors.Control
		Me.CmTestConnection.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmTestConnection.Enabled = False
		Me.CmTestConnection.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmTestConnection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmTestConnection.Location = New System.Drawing.Point(88, 56)
		Me.CmTestConnection.Name = "CmTestConnection"
		Me.CmTestConnection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmTestConnection.Size = New System.Drawing.Size(481, 97)
		Me.CmTestConnection.TabIndex = 22
		Me.CmTestConnection.Text = "Command1"
		Me.CmTestConnection.UseVisualStyleBackColor = False
		Me.CmTestConnection.Visible = False
		'
		'FrTestConnection
		'
		Me.FrTestConnection.BackColor = System.Drawing.SystemColors.Control
		Me.FrTestConnection.Controls.Add(Me.ImODBCx)
		Me.FrTestConnection.Controls.Add(Me.LbTestComment)
		Me.FrTestConnection.Controls.Add(Me.LbTestStage)
		Me.FrTestConnection.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrTestConnection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrTestConnection.Location = New System.Drawing.Point(96, 64)
		Me.FrTestConnection.Name = "FrTestConnection"
		Me.FrTestConnection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrTestConnection.Size = New System.Drawing.Size(465, 81)
		Me.FrTestConnection.TabIndex = 19
		Me.FrTestConnection.TabStop = False
		Me.FrTestConnection.Text = "Test Connection"
		Me.FrTestConnection.Visible = False
		'
		'LbTestComment
		'
		Me.LbTestComment.AutoSize = True
		Me.LbTestComment.BackColor = System.Drawing.SystemColors.Control
		Me.LbTestComment.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbTestComment.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbTestComment.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbTestComment.Location = New System.Drawing.Point(16, 48)
		Me.LbTestComment.Name = "LbTestComment"
		Me.LbTestComment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbTestComment.Size = New System.Drawing.Size(51, 14)
		Me.LbTestComment.TabIndex = 21
		Me.LbTestComment.Text = "Comment"
		'
		'LbTestStage
		'
		Me.LbTestStage.AutoSize = True
		Me.LbTestStage.BackColor = System.Drawing.SystemColors.Control
		Me.LbTestStage.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbTestStage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbTestStage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbTestStage.Location = New System.Drawing.Point(16, 24)
		Me.LbTestStage.Name = "LbTestStage"
		Me.LbTestStage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbTestStage.Size = New System.Drawing.Size(35, 14)
		Me.LbTestStage.TabIndex = 20
		Me.LbTestStage.Text = "Stage"
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(695, 470)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "Reserved"
		'
		'_SSTab1_TabPage2
		'
		Me._SSTab1_TabPage2.Controls.Add(Me.FrEmailVIM)
		Me._SSTab1_TabPage2.Controls.Add(Me.FrEmailMAPI)
		Me._SSTab1_TabPage2.Controls.Add(Me.FrameEmailSystem)
		Me._SSTab1_TabPage2.Controls.Add(Me.cmdTestEmail)
		Me._SSTab1_TabPage2.Controls.Add(Me.FrEmailSMTP)
		Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
		Me._SSTab1_TabPage2.Size = New System.Drawing.Size(695, 470)
		Me._SSTab1_TabPage2.TabIndex = 2
		Me._SSTab1_TabPage2.Tag = "@EMAIL"
		Me._SSTab1_TabPage2.Text = "E-Mail"
		'
		'FrEmailVIM
		'
		Me.FrEmailVIM.BackColor = System.Drawing.SystemColors.Control
		Me.FrEmailVIM.Controls.Add(Me.txtPostOffice)
		Me.FrEmailVIM.Controls.Add(Me.FrameEmailPostOffice)
		Me.FrEmailVIM.Controls.Add(Me.LbEmailPostOffice)
		Me.FrEmailVIM.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrEmailVIM.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrEmailVIM.Location = New System.Drawing.Point(280, 104)
		Me.FrEmailVIM.Name = "FrEmailVIM"
		Me.FrEmailVIM.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrEmailVIM.Size = New System.Drawing.Size(257, 193)
		Me.FrEmailVIM.TabIndex = 26
		Me.FrEmailVIM.TabStop = False
		Me.FrEmailVIM.Tag = "@EMAIL_SETTING"
		Me.FrEmailVIM.Text = "E-mail Settings"
		Me.FrEmailVIM.Visible = False
		'
		'txtPostOffice
		'
		Me.txtPostOffice.AcceptsReturn = True
		Me.txtPostOffice.BackColor = System.Drawing.SystemColors.Window
		Me.txtPostOffice.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPostOffice.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPostOffice.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPostOffice.Location = New System.Drawing.Point(8, 40)
		Me.txtPostOffice.MaxLength = 0
		Me.txtPostOffice.Name = "txtPostOffice"
		Me.txtPostOffice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPostOffice.Size = New System.Drawing.Size(241, 20)
		Me.txtPostOffice.TabIndex = 33
		'
		'FrameEmailPostOffice
		'
		Me.FrameEmailPostOffice.BackColor = System.Drawing.SystemColors.Control
		Me.FrameEmailPostOffice.Controls.Add(Me.txtVIMPwd)
		Me.FrameEmailPostOffice.Controls.Add(Me.txtVIMUserName)
		Me.FrameEmailPostOffice.Controls.Add(Me._LbEmailPassword_0)
		Me.FrameEmailPostOffice.Controls.Add(Me._LbEmailUserName_0)
		Me.FrameEmailPostOffice.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrameEmailPostOffice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrameEmailPostOffice.Location = New System.Drawing.Point(8, 64)
		Me.FrameEmailPostOffice.Name = "FrameEmailPostOffice"
		Me.FrameEmailPostOffice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameEmailPostOffice.Size = New System.Drawing.Size(241, 113)
		Me.FrameEmailPostOffice.TabIndex = 28
		Me.FrameEmailPostOffice.TabStop = False
		'
		'txtVIMPwd
		'
		Me.txtVIMPwd.AcceptsReturn = True
		Me.txtVIMPwd.BackColor = System.Drawing.SystemColors.Window
		Me.txtVIMPwd.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtVIMPwd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVIMPwd.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtVIMPwd.Location = New System.Drawing.Point(8, 88)
		Me.txtVIMPwd.MaxLength = 0
		Me.txtVIMPwd.Name = "txtVIMPwd"
		Me.txtVIMPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtVIMPwd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtVIMPwd.Size = New System.Drawing.Size(225, 20)
		Me.txtVIMPwd.TabIndex = 30
		'
		'txtVIMUserName
		'
		Me.txtVIMUserName.AcceptsReturn = True
		Me.txtVIMUserName.BackColor = System.Drawing.SystemColors.Window
		Me.txtVIMUserName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtVIMUserName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVIMUserName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtVIMUserName.Location = New System.Drawing.Point(8, 40)
		Me.txtVIMUserName.MaxLength = 0
		Me.txtVIMUserName.Name = "txtVIMUserName"
		Me.txtVIMUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtVIMUserName.Size = New System.Drawing.Size(225, 20)
		Me.txtVIMUserName.TabIndex = 29
		'
		'_LbEmailPassword_0
		'
		Me._LbEmailPassword_0.AutoSize = True
		Me._LbEmailPassword_0.BackColor = System.Drawing.SystemColors.Control
		Me._LbEmailPassword_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._LbEmailPassword_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LbEmailPassword_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbEmailPassword.SetIndex(Me._LbEmailPassword_0, CType(0, Short))
		Me._LbEmailPassword_0.Location = New System.Drawing.Point(8, 64)
		Me._LbEmailPassword_0.Name = "_LbEmailPassword_0"
		Me._LbEmailPassword_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LbEmailPassword_0.Size = New System.Drawing.Size(57, 14)
		Me._LbEmailPassword_0.TabIndex = 32
		Me._LbEmailPassword_0.Tag = "@PASSWORD"
		Me._LbEmailPassword_0.Text = "Password"
		'
		'_LbEmailUserName_0
		'
		Me._LbEmailUserName_0.AutoSize = True
		Me._LbEmailUserName_0.BackColor = System.Drawing.SystemColors.Control
		Me._LbEmailUserName_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._LbEmailUserName_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LbEmailUserName_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbEmailUserName.SetIndex(Me._LbEmailUserName_0, CType(0, Short))
		Me._LbEmailUserName_0.Location = New System.Drawing.Point(8, 16)
		Me._LbEmailUserName_0.Name = "_LbEmailUserName_0"
		Me._LbEmailUserName_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LbEmailUserName_0.Size = New System.Drawing.Size(60, 14)
		Me._LbEmailUserName_0.TabIndex = 31
		Me._LbEmailUserName_0.Tag = "@USER_NAME"
		Me._LbEmailUserName_0.Text = "User Name"
		'
		'LbEmailPostOffice
		'
		Me.LbEmailPostOffice.AutoSize = True
		Me.LbEmailPostOffice.BackColor = System.Drawing.SystemColors.Control
		Me.LbEmailPostOffice.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbEmailPostOffice.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbEmailPostOffice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbEmailPostOffice.Location = New System.Drawing.Point(8, 24)
		Me.LbEmailPostOffice.Name = "LbEmailPostOffice"
		Me.LbEmailPostOffice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbEmailPostOffice.Size = New System.Drawing.Size(61, 14)
		Me.LbEmailPostOffice.TabIndex = 34
		Me.LbEmailPostOffice.Tag = "@EMAIL_OFFICE"
		Me.LbEmailPostOffice.Text = "Post Office"
		'
		'FrEmailMAPI
		'
		Me.FrEmailMAPI.BackColor = System.Drawing.SystemColors.Control
		Me.FrEmailMAPI.Controls.Add(Me.txtProfile)
		Me.FrEmailMAPI.Controls.Add(Me.cmdAssistProfile)
		Me.FrEmailMAPI.Controls.Add(Me.LbEmailProfile)
		Me.FrEmailMAPI.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrEmailMAPI.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrEmailMAPI.Location = New System.Drawing.Point(280, 312)
		Me.FrEmailMAPI.Name = "FrEmailMAPI"
		Me.FrEmailMAPI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrEmailMAPI.Size = New System.Drawing.Size(257, 73)
		Me.FrEmailMAPI.TabIndex = 35
		Me.FrEmailMAPI.TabStop = False
		Me.FrEmailMAPI.Tag = "@EMAIL_SETTING"
		Me.FrEmailMAPI.Text = "E-mail Settings"
		Me.FrEmailMAPI.Visible = False
		'
		'txtProfile
		'
		Me.txtProfile.AcceptsReturn = True
		Me.txtProfile.BackColor = System.Drawing.SystemColors.Window
		Me.txtProfile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtProfile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtProfile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtProfile.Location = New System.Drawing.Point(8, 40)
		Me.txtProfile.MaxLength = 0
		Me.txtProfile.Name = "txtProfile"
		Me.txtProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtProfile.Size = New System.Drawing.Size(209, 20)
		Me.txtProfile.TabIndex = 37
		'
		'cmdAssistProfile
		'
		Me.cmdAssistProfile.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAssistProfile.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAssistProfile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAssistProfile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAssistProfile.Location = New System.Drawing.Point(224, 40)
		Me.cmdAssistProfile.Name = "cmdAssistProfile"
		Me.cmdAssistProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAssistProfile.Size = New System.Drawing.Size(25, 17)
		Me.cmdAssistProfile.TabIndex = 36
		Me.cmdAssistProfile.Text = "..."
		Me.cmdAssistProfile.UseVisualStyleBackColor = False
		'
		'LbEmailProfile
		'
		Me.LbEmailProfile.AutoSize = True
		Me.LbEmailProfile.BackColor = System.Drawing.SystemColors.Control
		Me.LbEmailProfile.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbEmailProfile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbEmailProfile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbEmailProfile.Location = New System.Drawing.Point(8, 24)
		Me.LbEmailProfile.Name = "LbEmailProfile"
		Me.LbEmailProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbEmailProfile.Size = New System.Drawing.Size(63, 14)
		Me.LbEmailProfile.TabIndex = 38
		Me.LbEmailProfile.Tag = "@USER_PROFILE"
		Me.LbEmailProfile.Text = "User Profile"
		'
		'FrameEmailSystem
		'
		Me.FrameEmailSystem.BackColor = System.Drawing.SystemColors.Control
		Me.FrameEmailSystem.Controls.Add(Me.optLotus)
		Me.FrameEmailSystem.Controls.Add(Me.optMAPI)
		Me.FrameEmailSystem.Controls.Add(Me.optSMTP)
		Me.FrameEmailSystem.Controls.Add(Me.optVIM)
		Me.FrameEmailSystem.Controls.Add(Me._ImEmail_1)
		Me.FrameEmailSystem.Controls.Add(Me._ImEmail_0)
		Me.FrameEmailSystem.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrameEmailSystem.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrameEmailSystem.Location = New System.Drawing.Point(16, 32)
		Me.FrameEmailSystem.Name = "FrameEmailSystem"
		Me.FrameEmailSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameEmailSystem.Size = New System.Drawing.Size(257, 121)
		Me.FrameEmailSystem.TabIndex = 23
		Me.FrameEmailSystem.TabStop = False
		Me.FrameEmailSystem.Tag = "@EMAIL_CLIENT"
		Me.FrameEmailSystem.Text = "Mail Client"
		'
		'optLotus
		'
		Me.optLotus.BackColor = System.Drawing.SystemColors.Control
		Me.optLotus.Cursor = System.Windows.Forms.Cursors.Default
		Me.optLotus.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optLotus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optLotus.Location = New System.Drawing.Point(8, 80)
		Me.optLotus.Name = "optLotus"
		Me.optLotus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optLotus.Size = New System.Drawing.Size(184, 24)
		Me.optLotus.TabIndex = 54
		Me.optLotus.TabStop = True
		Me.optLotus.Text = "Lotus"
		Me.optLotus.UseVisualStyleBackColor = False
		'
		'optMAPI
		'
		Me.optMAPI.BackColor = System.Drawing.SystemColors.Control
		Me.optMAPI.Checked = True
		Me.optMAPI.Cursor = System.Windows.Forms.Cursors.Default
		Me.optMAPI.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optMAPI.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optMAPI.Location = New System.Drawing.Point(8, 24)
		Me.optMAPI.Name = "optMAPI"
		Me.optMAPI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optMAPI.Size = New System.Drawing.Size(184, 24)
		Me.optMAPI.TabIndex = 24
		Me.optMAPI.TabStop = True
		Me.optMAPI.Tag = "@MAPI"
		Me.optMAPI.Text = "MAPI"
		Me.optMAPI.UseVisualStyleBackColor = False
		'
		'optSMTP
		'
		Me.optSMTP.BackColor = System.Drawing.SystemColors.Control
		Me.optSMTP.Cursor = System.Windows.Forms.Cursors.Default
		Me.optSMTP.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optSMTP.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optSMTP.Location = New System.Drawing.Point(8, 52)
		Me.optSMTP.Name = "optSMTP"
		Me.optSMTP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optSMTP.Size = New System.Drawing.Size(184, 24)
		Me.optSMTP.TabIndex = 25
		Me.optSMTP.TabStop = True
		Me.optSMTP.Tag = "@SMTP"
		Me.optSMTP.Text = "SMTP"
		Me.optSMTP.UseVisualStyleBackColor = False
		'
		'optVIM
		'
		Me.optVIM.BackColor = System.Drawing.SystemColors.Control
		Me.optVIM.Cursor = System.Windows.Forms.Cursors.Default
		Me.optVIM.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optVIM.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optVIM.Location = New System.Drawing.Point(200, 80)
		Me.optVIM.Name = "optVIM"
		Me.optVIM.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optVIM.Size = New System.Drawing.Size(49, 25)
		Me.optVIM.TabIndex = 27
		Me.optVIM.TabStop = True
		Me.optVIM.Text = "VIM"
		Me.optVIM.UseVisualStyleBackColor = False
		Me.optVIM.Visible = False
		'
		'_ImEmail_1
		'
		Me._ImEmail_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._ImEmail_1.Image = CType(resources.GetObject("_ImEmail_1.Image"), System.Drawing.Image)
		Me.ImEmail.SetIndex(Me._ImEmail_1, CType(1, Short))
		Me._ImEmail_1.Location = New System.Drawing.Point(216, 16)
		Me._ImEmail_1.Name = "_ImEmail_1"
		Me._ImEmail_1.Size = New System.Drawing.Size(32, 32)
		Me._ImEmail_1.TabIndex = 55
		Me._ImEmail_1.TabStop = False
		Me._ImEmail_1.Tag = "//H@CONFIRM_CONN"
		'
		'_ImEmail_0
		'
		Me._ImEmail_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._ImEmail_0.Image = CType(resources.GetObject("_ImEmail_0.Image"), System.Drawing.Image)
		Me.ImEmail.SetIndex(Me._ImEmail_0, CType(0, Short))
		Me._ImEmail_0.Location = New System.Drawing.Point(216, 16)
		Me._ImEmail_0.Name = "_ImEmail_0"
		Me._ImEmail_0.Size = New System.Drawing.Size(32, 32)
		Me._ImEmail_0.TabIndex = 56
		Me._ImEmail_0.TabStop = False
		Me._ImEmail_0.Tag = "//H@EMAIL_TEST_OK"
		'
		'cmdTestEmail
		'
		Me.cmdTestEmail.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTestEmail.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTestEmail.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTestEmail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTestEmail.Location = New System.Drawing.Point(280, 40)
		Me.cmdTestEmail.Name = "cmdTestEmail"
		Me.cmdTestEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTestEmail.Size = New System.Drawing.Size(105, 25)
		Me.cmdTestEmail.TabIndex = 50
		Me.cmdTestEmail.Tag = "@TEST& &e"
		Me.cmdTestEmail.Text = "T&est"
		Me.cmdTestEmail.UseVisualStyleBackColor = False
		'
		'FrEmailSMTP
		'
		Me.FrEmailSMTP.BackColor = System.Drawing.SystemColors.Control
		Me.FrEmailSMTP.Controls.Add(Me.txtServer)
		Me.FrEmailSMTP.Controls.Add(Me.FrameSMPTSettings)
		Me.FrEmailSMTP.Controls.Add(Me.cmdAssistServer)
		Me.FrEmailSMTP.Controls.Add(Me.LbSMTPServer)
		Me.FrEmailSMTP.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrEmailSMTP.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrEmailSMTP.Location = New System.Drawing.Point(16, 168)
		Me.FrEmailSMTP.Name = "FrEmailSMTP"
		Me.FrEmailSMTP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrEmailSMTP.Size = New System.Drawing.Size(257, 241)
		Me.FrEmailSMTP.TabIndex = 39
		Me.FrEmailSMTP.TabStop = False
		Me.FrEmailSMTP.Tag = "@EMAIL_SETTING"
		Me.FrEmailSMTP.Text = "E-mail Settings"
		Me.FrEmailSMTP.Visible = False
		'
		'txtServer
		'
		Me.txtServer.AcceptsReturn = True
		Me.txtServer.BackColor = System.Drawing.SystemColors.Window
		Me.txtServer.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtServer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtServer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtServer.Location = New System.Drawing.Point(8, 40)
		Me.txtServer.MaxLength = 0
		Me.txtServer.Name = "txtServer"
		Me.txtServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtServer.Size = New System.Drawing.Size(209, 20)
		Me.txtServer.TabIndex = 48
		'
		'FrameSMPTSettings
		'
		Me.FrameSMPTSettings.BackColor = System.Drawing.SystemColors.Control
		Me.FrameSMPTSettings.Controls.Add(Me.txtLogon)
		Me.FrameSMPTSettings.Controls.Add(Me.txtPassword)
		Me.FrameSMPTSettings.Controls.Add(Me.txtReplyAddress)
		Me.FrameSMPTSettings.Controls.Add(Me._LbEmailUserName_1)
		Me.FrameSMPTSettings.Controls.Add(Me._LbEmailPassword_1)
		Me.FrameSMPTSettings.Controls.Add(Me.LbEmailReplayAddress)
		Me.FrameSMPTSettings.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrameSMPTSettings.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrameSMPTSettings.Location = New System.Drawing.Point(8, 64)
		Me.FrameSMPTSettings.Name = "FrameSMPTSettings"
		Me.FrameSMPTSettings.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameSMPTSettings.Size = New System.Drawing.Size(241, 153)
		Me.FrameSMPTSettings.TabIndex = 41
		Me.FrameSMPTSettings.TabStop = False
		'
		'txtLogon
		'
		Me.txtLogon.AcceptsReturn = True
		Me.txtLogon.BackColor = System.Drawing.SystemColors.Window
		Me.txtLogon.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLogon.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLogon.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLogon.Location = New System.Drawing.Point(8, 40)
		Me.txtLogon.MaxLength = 0
		Me.txtLogon.Name = "txtLogon"
		Me.txtLogon.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLogon.Size = New System.Drawing.Size(225, 20)
		Me.txtLogon.TabIndex = 44
		'
		'txtPassword
		'
		Me.txtPassword.AcceptsReturn = True
		Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
		Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPassword.Location = New System.Drawing.Point(8, 88)
		Me.txtPassword.MaxLength = 0
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPassword.Size = New System.Drawing.Size(225, 20)
		Me.txtPassword.TabIndex = 43
		'
		'txtReplyAddress
		'
		Me.txtReplyAddress.AcceptsReturn = True
		Me.txtReplyAddress.BackColor = System.Drawing.SystemColors.Window
		Me.txtReplyAddress.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtReplyAddress.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtReplyAddress.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtReplyAddress.Location = New System.Drawing.Point(8, 128)
		Me.txtReplyAddress.MaxLength = 0
		Me.txtReplyAddress.Name = "txtReplyAddress"
		Me.txtReplyAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtReplyAddress.Size = New System.Drawing.Size(225, 20)
		Me.txtReplyAddress.TabIndex = 42
		'
		'_LbEmailUserName_1
		'
		Me._LbEmailUserName_1.AutoSize = True
		Me._LbEmailUserName_1.BackColor = System.Drawing.SystemColors.Control
		Me._LbEmailUserName_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._LbEmailUserName_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LbEmailUserName_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbEmailUserName.SetIndex(Me._LbEmailUserName_1, CType(1, Short))
		Me._LbEmailUserName_1.Location = New System.Drawing.Point(8, 16)
		Me._LbEmailUserName_1.Name = "_LbEmailUserName_1"
		Me._LbEmailUserName_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LbEmailUserName_1.Size = New System.Drawing.Size(60, 14)
		Me._LbEmailUserName_1.TabIndex = 47
		Me._LbEmailUserName_1.Tag = "@USER_NAME"
		Me._LbEmailUserName_1.Text = "User Name"
		'
		'_LbEmailPassword_1
		'
		Me._LbEmailPassword_1.AutoSize = True
		Me._LbEmailPassword_1.BackColor = System.Drawing.SystemColors.Control
		Me._LbEmailPassword_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._LbEmailPassword_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LbEmailPassword_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbEmailPassword.SetIndex(Me._LbEmailPassword_1, CType(1, Short))
		Me._LbEmailPassword_1.Location = New System.Drawing.Point(8, 64)
		Me._LbEmailPassword_1.Name = "_LbEmailPassword_1"
		Me._LbEmailPassword_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LbEmailPassword_1.Size = New System.Drawing.Size(57, 14)
		Me._LbEmailPassword_1.TabIndex = 46
		Me._LbEmailPassword_1.Tag = "@PASSWORD"
		Me._LbEmailPassword_1.Text = "Password"
		'
		'LbEmailReplayAddress
		'
		Me.LbEmailReplayAddress.AutoSize = True
		Me.LbEmailReplayAddress.BackColor = System.Drawing.SystemColors.Control
		Me.LbEmailReplayAddress.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbEmailReplayAddress.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbEmailReplayAddress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbEmailReplayAddress.Location = New System.Drawing.Point(8, 112)
		Me.LbEmailReplayAddress.Name = "LbEmailReplayAddress"
		Me.LbEmailReplayAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbEmailReplayAddress.Size = New System.Drawing.Size(80, 14)
		Me.LbEmailReplayAddress.TabIndex = 45
		Me.LbEmailReplayAddress.Tag = "@EMAIL_ADDRESS"
		Me.LbEmailReplayAddress.Text = "E-mail Address"
		'
		'cmdAssistServer
		'
		Me.cmdAssistServer.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAssistServer.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAssistServer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAssistServer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAssistServer.Location = New System.Drawing.Point(224, 40)
		Me.cmdAssistServer.Name = "cmdAssistServer"
		Me.cmdAssistServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAssistServer.Size = New System.Drawing.Size(25, 17)
		Me.cmdAssistServer.TabIndex = 40
		Me.cmdAssistServer.Text = "..."
		Me.cmdAssistServer.UseVisualStyleBackColor = False
		'
		'LbSMTPServer
		'
		Me.LbSMTPServer.AutoSize = True
		Me.LbSMTPServer.BackColor = System.Drawing.SystemColors.Control
		Me.LbSMTPServer.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbSMTPServer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbSMTPServer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbSMTPServer.Location = New System.Drawing.Point(8, 24)
		Me.LbSMTPServer.Name = "LbSMTPServer"
		Me.LbSMTPServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbSMTPServer.Size = New System.Drawing.Size(70, 14)
		Me.LbSMTPServer.TabIndex = 49
		Me.LbSMTPServer.Tag = "@EMAIL_SMTP_SRV"
		Me.LbSMTPServer.Text = "SMTP Server"
		'
		'_SSTab1_TabPage3
		'
		Me._SSTab1_TabPage3.Controls.Add(Me.FrFavorites)
		Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
		Me._SSTab1_TabPage3.Size = New System.Drawing.Size(695, 470)
		Me._SSTab1_TabPage3.TabIndex = 3
		Me._SSTab1_TabPage3.Tag = "@OTHER"
		Me._SSTab1_TabPage3.Text = "Other"
		'
		'FrFavorites
		'
		Me.FrFavorites.BackColor = System.Drawing.SystemColors.Control
		Me.FrFavorites.Controls.Add(Me._OpFavoritesLocation_1)
		Me.FrFavorites.Controls.Add(Me._OpFavoritesLocation_0)
		Me.FrFavorites.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrFavorites.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrFavorites.Location = New System.Drawing.Point(16, 32)
		Me.FrFavorites.Name = "FrFavorites"
		Me.FrFavorites.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrFavorites.Size = New System.Drawing.Size(233, 81)
		Me.FrFavorites.TabIndex = 62
		Me.FrFavorites.TabStop = False
		Me.FrFavorites.Tag = "@FAVORITES"
		Me.FrFavorites.Text = "Favorties"
		'
		'_OpFavoritesLocation_1
		'
		Me._OpFavoritesLocation_1.BackColor = System.Drawing.SystemColors.Control
		Me._OpFavoritesLocation_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._OpFavoritesLocation_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._OpFavoritesLocation_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OpFavoritesLocation.SetIndex(Me._OpFavoritesLocation_1, CType(1, Short))
		Me._OpFavoritesLocation_1.Location = New System.Drawing.Point(32, 48)
		Me._OpFavoritesLocation_1.Name = "_OpFavoritesLocation_1"
		Me._OpFavoritesLocation_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OpFavoritesLocation_1.Size = New System.Drawing.Size(145, 17)
		Me._OpFavoritesLocation_1.TabIndex = 64
		Me._OpFavoritesLocation_1.TabStop = True
		Me._OpFavoritesLocation_1.Tag = "@CLIENT_SIDE"
		Me._OpFavoritesLocation_1.Text = "Client"
		Me._OpFavoritesLocation_1.UseVisualStyleBackColor = False
		'
		'_OpFavoritesLocation_0
		'
		Me._OpFavoritesLocation_0.BackColor = System.Drawing.SystemColors.Control
		Me._OpFavoritesLocation_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._OpFavoritesLocation_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._OpFavoritesLocation_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OpFavoritesLocation.SetIndex(Me._OpFavoritesLocation_0, CType(0, Short))
		Me._OpFavoritesLocation_0.Location = New System.Drawing.Point(32, 24)
		Me._OpFavoritesLocation_0.Name = "_OpFavoritesLocation_0"
		Me._OpFavoritesLocation_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OpFavoritesLocation_0.Size = New System.Drawing.Size(145, 17)
		Me._OpFavoritesLocation_0.TabIndex = 63
		Me._OpFavoritesLocation_0.TabStop = True
		Me._OpFavoritesLocation_0.Tag = "@SERVER_SIDE"
		Me._OpFavoritesLocation_0.Text = "Server"
		Me._OpFavoritesLocation_0.UseVisualStyleBackColor = False
		'
		'TabPage1
		'
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Size = New System.Drawing.Size(695, 470)
		Me.TabPage1.TabIndex = 4
		Me.TabPage1.Text = "TabPage1"
		'
		'ImForm
		'
		Me.ImForm.ImageStream = CType(resources.GetObject("ImForm.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImForm.TransparentColor = System.Drawing.Color.Transparent
		Me.ImForm.Images.SetKeyName(0, "data_connection")
		Me.ImForm.Images.SetKeyName(1, "mail")
		'
		'MainMenu1
		'
		Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuEdit})
		'
		'MenuFile
		'
		Me.MenuFile.Index = 0
		Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuNew, Me.MenuFileLine1, Me.MenuSave, Me.MenuExit})
		Me.MenuFile.Tag = "@FILE&"
		Me.MenuFile.Text = "@FILE&"
		'
		'MenuNew
		'
		Me.MenuNew.Index = 0
		Me.MenuNew.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAddConnection, Me.MenuAddDB})
		Me.MenuNew.Tag = "@NEW&"
		Me.MenuNew.Text = "@NEW&"
		'
		'MenuAddConnection
		'
		Me.MenuAddConnection.Index = 0
		Me.MenuAddConnection.Tag = "@MENU_CONNECT"
		Me.MenuAddConnection.Text = "@MENU_CONNECT"
		'
		'MenuAddDB
		'
		Me.MenuAddDB.Index = 1
		Me.MenuAddDB.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAddDatabaseCubeAnalysis, Me.MenuAddDatabaseTextFiles, Me.MenuAddDatabaseXL, Me.MenuAddDatabaseMSSQL, Me.MenuAddDatabaseOracle, Me.MenuAddDatabaseMicrosoftAccess, Me.MenuAddDatabaseOther})
		Me.MenuAddDB.Tag = "@DB"
		Me.MenuAddDB.Text = "@DB"
		'
		'MenuAddDatabaseCubeAnalysis
		'
		Me.MenuAddDatabaseCubeAnalysis.Index = 0
		Me.MenuAddDatabaseCubeAnalysis.Tag = "@CUBE_ANALYSE&"
		Me.MenuAddDatabaseCubeAnalysis.Text = "@CUBE_ANALYSE"
		'
		'MenuAddDatabaseTextFiles
		'
		Me.MenuAddDatabaseTextFiles.Index = 1
		Me.MenuAddDatabaseTextFiles.Tag = "@FILE_TEXT"
		Me.MenuAddDatabaseTextFiles.Text = "@FILE_TEXT"
		'
		'MenuAddDatabaseXL
		'
		Me.MenuAddDatabaseXL.Index = 2
		Me.MenuAddDatabaseXL.Tag = "@EXCEL_WBOOK"
		Me.MenuAddDatabaseXL.Text = "@EXCEL_WBOOK"
		'
		'MenuAddDatabaseMSSQL
		'
		Me.MenuAddDatabaseMSSQL.Index = 3
		Me.MenuAddDatabaseMSSQL.Tag = "@MS_SQL"
		Me.MenuAddDatabaseMSSQL.Text = "@MS_SQL"
		'
		'MenuAddDatabaseOracle
		'
		Me.MenuAddDatabaseOracle.Index = 4
		Me.MenuAddDatabaseOracle.Tag = "Oracle"
		Me.MenuAddDatabaseOracle.Text = "Oracle"
		'
		'MenuAddDatabaseMicrosoftAccess
		'
		Me.MenuAddDatabaseMicrosoftAccess.Index = 5
		Me.MenuAddDatabaseMicrosoftAccess.Tag = "@MS_ACCESS"
		Me.MenuAddDatabaseMicrosoftAccess.Text = "@MS_ACCESS"
		'
		'MenuAddDatabaseOther
		'
		Me.MenuAddDatabaseOther.Index = 6
		Me.MenuAddDatabaseOther.Tag = "@OTHER"
		Me.MenuAddDatabaseOther.Text = "@OTHER"
		'
		'MenuFileLine1
		'
		Me.MenuFileLine1.Index = 1
		Me.MenuFileLine1.Tag = "-"
		Me.MenuFileLine1.Text = "-"
		'
		'MenuSave
		'
		Me.MenuSave.Index = 2
		Me.MenuSave.Tag = "@SAVE&"
		Me.MenuSave.Text = "@SAVE"
		'
		'MenuExit
		'
		Me.MenuExit.Index = 3
		Me.MenuExit.Tag = "@EXIT&"
		Me.MenuExit.Text = "@EXIT"
		'
		'MenuEdit
		'
		Me.MenuEdit.Index = 1
		Me.MenuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDelete, Me.MenuTestConnection})
		Me.MenuEdit.Tag = "@EDIT&"
		Me.MenuEdit.Text = "@EDIT"
		'
		'MenuDelete
		'
		Me.MenuDelete.Index = 0
		Me.MenuDelete.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDeleteConnection})
		Me.MenuDelete.Tag = "@DELETE&"
		Me.MenuDelete.Text = "@DELETE&"
		'
		'MenuDeleteConnection
		'
		Me.MenuDeleteConnection.Index = 0
		Me.MenuDeleteConnection.Tag = "@MENU_CONNECT"
		Me.MenuDeleteConnection.Text = "@MENU_CONNECT"
		'
		'MenuTestConnection
		'
		Me.MenuTestConnection.Index = 1
		Me.MenuTestConnection.Tag = "@TEST_CONNECT&"
		Me.MenuTestConnection.Text = "@TEST_CONNECT&"
		'
		'FrmSetup
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CmCancel
		Me.ClientSize = New System.Drawing.Size(847, 539)
		Me.Controls.Add(Me.FrButtons)
		Me.Controls.Add(Me.CbWork)
		Me.Controls.Add(Me.SSTab1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(65, 172)
		Me.Menu = Me.MainMenu1
		Me.MinimumSize = New System.Drawing.Size(855, 568)
		Me.Name = "FrmSetup"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Tag = "@CLIENT_SETUP"
		Me.Text = "Client Setup"
		CType(Me.ImODBCx, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FrButtons.ResumeLayout(False)
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		Me.FrConnectionDetails.ResumeLayout(False)
		Me.FrConnectionDetails.PerformLayout()
		Me.FrProductSubIndex.ResumeLayout(False)
		Me.FrProductSubIndex.PerformLayout()
		Me.FrDatabase.ResumeLayout(False)
		CType(Me.ImProduct, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._ImConnectionStatus_2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._ImConnectionStatus_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._ImConnectionStatus_0, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FrTestConnection.ResumeLayout(False)
		Me.FrTestConnection.PerformLayout()
		Me._SSTab1_TabPage2.ResumeLayout(False)
		Me.FrEmailVIM.ResumeLayout(False)
		Me.FrEmailVIM.PerformLayout()
		Me.FrameEmailPostOffice.ResumeLayout(False)
		Me.FrameEmailPostOffice.PerformLayout()
		Me.FrEmailMAPI.ResumeLayout(False)
		Me.FrEmailMAPI.PerformLayout()
		Me.FrameEmailSystem.ResumeLayout(False)
		CType(Me._ImEmail_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._ImEmail_0, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FrEmailSMTP.ResumeLayout(False)
		Me.FrEmailSMTP.PerformLayout()
		Me.FrameSMPTSettings.ResumeLayout(False)
		Me.FrameSMPTSettings.PerformLayout()
		Me._SSTab1_TabPage3.ResumeLayout(False)
		Me.FrFavorites.ResumeLayout(False)
		CType(Me.ImConnectionStatus, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImEmail, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LbEmailPassword, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LbEmailUserName, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OpFavoritesLocation, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
