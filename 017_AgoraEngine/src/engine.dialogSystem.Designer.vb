Partial Friend Class fmSystemDialog
    Inherits System.Windows.Forms.Form
    Friend WithEvents tbMessage As System.Windows.Forms.TabPage
    Public WithEvents pcMessageInfo As System.Windows.Forms.PictureBox
    Public WithEvents txMessage As System.Windows.Forms.TextBox
    Public WithEvents LbMessageTitle As System.Windows.Forms.Label
    Friend WithEvents cmMessageContinue As System.Windows.Forms.Button
    Public WithEvents pcMessageWarning As System.Windows.Forms.PictureBox
    Friend WithEvents MessageCloseTimer As System.Windows.Forms.Timer

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tbSystemWarning As System.Windows.Forms.TabPage
    Friend WithEvents tbDebug As System.Windows.Forms.TabPage
    Public WithEvents cmSystemWarningSaveToFile As System.Windows.Forms.Button
    Public WithEvents ckSystemWarningDontShow As System.Windows.Forms.CheckBox
    Public WithEvents cmSystemWarningClipboard As System.Windows.Forms.Button
    Public WithEvents CmSystemWarnContinue As System.Windows.Forms.Button
    Friend WithEvents tbDialog As System.Windows.Forms.TabControl
    Public WithEvents TxSystemWarningDetails As System.Windows.Forms.TextBox
    Public WithEvents LbSystemWarningProductName As System.Windows.Forms.Label
    Public WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Public WithEvents cmDebugContinue As System.Windows.Forms.Button
    Public WithEvents cmDebugCopy As System.Windows.Forms.Button
    Public WithEvents LbDebugProductName As System.Windows.Forms.Label
    Public WithEvents TxDebugDetails As System.Windows.Forms.TextBox
    Public WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Public WithEvents cmDebugSaveToFile As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmSystemDialog))
        Me.tbDialog = New System.Windows.Forms.TabControl
        Me.tbSystemWarning = New System.Windows.Forms.TabPage
        Me.LbSystemWarningProductName = New System.Windows.Forms.Label
        Me.cmSystemWarningSaveToFile = New System.Windows.Forms.Button
        Me.ckSystemWarningDontShow = New System.Windows.Forms.CheckBox
        Me.cmSystemWarningClipboard = New System.Windows.Forms.Button
        Me.CmSystemWarnContinue = New System.Windows.Forms.Button
        Me.TxSystemWarningDetails = New System.Windows.Forms.TextBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.tbDebug = New System.Windows.Forms.TabPage
        Me.cmDebugContinue = New System.Windows.Forms.Button
        Me.cmDebugCopy = New System.Windows.Forms.Button
        Me.LbDebugProductName = New System.Windows.Forms.Label
        Me.TxDebugDetails = New System.Windows.Forms.TextBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.cmDebugSaveToFile = New System.Windows.Forms.Button
        Me.tbMessage = New System.Windows.Forms.TabPage
        Me.pcMessageWarning = New System.Windows.Forms.PictureBox
        Me.cmMessageContinue = New System.Windows.Forms.Button
        Me.txMessage = New System.Windows.Forms.TextBox
        Me.LbMessageTitle = New System.Windows.Forms.Label
        Me.pcMessageInfo = New System.Windows.Forms.PictureBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.MessageCloseTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tbDialog.SuspendLayout()
        Me.tbSystemWarning.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbDebug.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMessage.SuspendLayout()
        CType(Me.pcMessageWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pcMessageInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbDialog
        '
        Me.tbDialog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbDialog.Controls.Add(Me.tbSystemWarning)
        Me.tbDialog.Controls.Add(Me.tbDebug)
        Me.tbDialog.Controls.Add(Me.tbMessage)
        Me.tbDialog.ItemSize = New System.Drawing.Size(89, 18)
        Me.tbDialog.Location = New System.Drawing.Point(0, 0)
        Me.tbDialog.Name = "tbDialog"
        Me.tbDialog.SelectedIndex = 0
        Me.tbDialog.Size = New System.Drawing.Size(696, 345)
        Me.tbDialog.TabIndex = 13
        '
        'tbSystemWarning
        '
        Me.tbSystemWarning.Controls.Add(Me.LbSystemWarningProductName)
        Me.tbSystemWarning.Controls.Add(Me.cmSystemWarningSaveToFile)
        Me.tbSystemWarning.Controls.Add(Me.ckSystemWarningDontShow)
        Me.tbSystemWarning.Controls.Add(Me.cmSystemWarningClipboard)
        Me.tbSystemWarning.Controls.Add(Me.CmSystemWarnContinue)
        Me.tbSystemWarning.Controls.Add(Me.TxSystemWarningDetails)
        Me.tbSystemWarning.Controls.Add(Me.PictureBox2)
        Me.tbSystemWarning.Location = New System.Drawing.Point(4, 22)
        Me.tbSystemWarning.Name = "tbSystemWarning"
        Me.tbSystemWarning.Size = New System.Drawing.Size(688, 319)
        Me.tbSystemWarning.TabIndex = 0
        Me.tbSystemWarning.Text = "System Warning"
        Me.tbSystemWarning.UseVisualStyleBackColor = True
        '
        'LbSystemWarningProductName
        '
        Me.LbSystemWarningProductName.AutoSize = True
        Me.LbSystemWarningProductName.BackColor = System.Drawing.SystemColors.Control
        Me.LbSystemWarningProductName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbSystemWarningProductName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbSystemWarningProductName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LbSystemWarningProductName.Location = New System.Drawing.Point(72, 16)
        Me.LbSystemWarningProductName.Name = "LbSystemWarningProductName"
        Me.LbSystemWarningProductName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbSystemWarningProductName.Size = New System.Drawing.Size(182, 14)
        Me.LbSystemWarningProductName.TabIndex = 16
        Me.LbSystemWarningProductName.Text = "LbSystemWarningProductName"
        Me.LbSystemWarningProductName.UseMnemonic = False
        '
        'cmSystemWarningSaveToFile
        '
        Me.cmSystemWarningSaveToFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmSystemWarningSaveToFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmSystemWarningSaveToFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmSystemWarningSaveToFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmSystemWarningSaveToFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmSystemWarningSaveToFile.Location = New System.Drawing.Point(312, 281)
        Me.cmSystemWarningSaveToFile.Name = "cmSystemWarningSaveToFile"
        Me.cmSystemWarningSaveToFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmSystemWarningSaveToFile.Size = New System.Drawing.Size(120, 25)
        Me.cmSystemWarningSaveToFile.TabIndex = 13
        Me.cmSystemWarningSaveToFile.Tag = "@FILESAVE&"
        Me.cmSystemWarningSaveToFile.Text = "&Save to File"
        Me.cmSystemWarningSaveToFile.UseVisualStyleBackColor = False
        '
        'ckSystemWarningDontShow
        '
        Me.ckSystemWarningDontShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ckSystemWarningDontShow.BackColor = System.Drawing.SystemColors.Control
        Me.ckSystemWarningDontShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckSystemWarningDontShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckSystemWarningDontShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckSystemWarningDontShow.Location = New System.Drawing.Point(16, 273)
        Me.ckSystemWarningDontShow.Name = "ckSystemWarningDontShow"
        Me.ckSystemWarningDontShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckSystemWarningDontShow.Size = New System.Drawing.Size(257, 33)
        Me.ckSystemWarningDontShow.TabIndex = 14
        Me.ckSystemWarningDontShow.Tag = "@DONT_SHOW_MSG"
        Me.ckSystemWarningDontShow.Text = "Don't show this message again"
        Me.ckSystemWarningDontShow.UseVisualStyleBackColor = False
        '
        'cmSystemWarningClipboard
        '
        Me.cmSystemWarningClipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmSystemWarningClipboard.BackColor = System.Drawing.SystemColors.Control
        Me.cmSystemWarningClipboard.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmSystemWarningClipboard.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmSystemWarningClipboard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmSystemWarningClipboard.Location = New System.Drawing.Point(440, 281)
        Me.cmSystemWarningClipboard.Name = "cmSystemWarningClipboard"
        Me.cmSystemWarningClipboard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmSystemWarningClipboard.Size = New System.Drawing.Size(112, 25)
        Me.cmSystemWarningClipboard.TabIndex = 12
        Me.cmSystemWarningClipboard.Tag = "@COPY"
        Me.cmSystemWarningClipboard.Text = "&Copy"
        Me.cmSystemWarningClipboard.UseVisualStyleBackColor = False
        '
        'CmSystemWarnContinue
        '
        Me.CmSystemWarnContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmSystemWarnContinue.BackColor = System.Drawing.SystemColors.Control
        Me.CmSystemWarnContinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmSystemWarnContinue.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmSystemWarnContinue.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmSystemWarnContinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmSystemWarnContinue.Location = New System.Drawing.Point(568, 281)
        Me.CmSystemWarnContinue.Name = "CmSystemWarnContinue"
        Me.CmSystemWarnContinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmSystemWarnContinue.Size = New System.Drawing.Size(112, 25)
        Me.CmSystemWarnContinue.TabIndex = 11
        Me.CmSystemWarnContinue.Tag = "@CONTINUE&"
        Me.CmSystemWarnContinue.Text = "&Continue"
        Me.CmSystemWarnContinue.UseVisualStyleBackColor = False
        '
        'TxSystemWarningDetails
        '
        Me.TxSystemWarningDetails.AcceptsReturn = True
        Me.TxSystemWarningDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxSystemWarningDetails.BackColor = System.Drawing.SystemColors.Window
        Me.TxSystemWarningDetails.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxSystemWarningDetails.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxSystemWarningDetails.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxSystemWarningDetails.Location = New System.Drawing.Point(8, 56)
        Me.TxSystemWarningDetails.MaxLength = 0
        Me.TxSystemWarningDetails.Multiline = True
        Me.TxSystemWarningDetails.Name = "TxSystemWarningDetails"
        Me.TxSystemWarningDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxSystemWarningDetails.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxSystemWarningDetails.Size = New System.Drawing.Size(664, 209)
        Me.TxSystemWarningDetails.TabIndex = 10
        Me.TxSystemWarningDetails.Tag = "//R"
        Me.TxSystemWarningDetails.Text = "TxSystemWarningDetails"
        Me.TxSystemWarningDetails.WordWrap = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(48, 40)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 15
        Me.PictureBox2.TabStop = False
        '
        'tbDebug
        '
        Me.tbDebug.Controls.Add(Me.cmDebugContinue)
        Me.tbDebug.Controls.Add(Me.cmDebugCopy)
        Me.tbDebug.Controls.Add(Me.LbDebugProductName)
        Me.tbDebug.Controls.Add(Me.TxDebugDetails)
        Me.tbDebug.Controls.Add(Me.PictureBox3)
        Me.tbDebug.Controls.Add(Me.cmDebugSaveToFile)
        Me.tbDebug.Location = New System.Drawing.Point(4, 22)
        Me.tbDebug.Name = "tbDebug"
        Me.tbDebug.Size = New System.Drawing.Size(688, 319)
        Me.tbDebug.TabIndex = 1
        Me.tbDebug.Text = "Debug"
        Me.tbDebug.UseVisualStyleBackColor = True
        '
        'cmDebugContinue
        '
        Me.cmDebugContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmDebugContinue.BackColor = System.Drawing.SystemColors.Control
        Me.cmDebugContinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmDebugContinue.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmDebugContinue.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmDebugContinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmDebugContinue.Location = New System.Drawing.Point(560, 281)
        Me.cmDebugContinue.Name = "cmDebugContinue"
        Me.cmDebugContinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmDebugContinue.Size = New System.Drawing.Size(112, 25)
        Me.cmDebugContinue.TabIndex = 18
        Me.cmDebugContinue.Tag = "@CONTINUE&"
        Me.cmDebugContinue.Text = "&Continue"
        Me.cmDebugContinue.UseVisualStyleBackColor = False
        '
        'cmDebugCopy
        '
        Me.cmDebugCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmDebugCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmDebugCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmDebugCopy.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmDebugCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmDebugCopy.Location = New System.Drawing.Point(440, 281)
        Me.cmDebugCopy.Name = "cmDebugCopy"
        Me.cmDebugCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmDebugCopy.Size = New System.Drawing.Size(112, 25)
        Me.cmDebugCopy.TabIndex = 19
        Me.cmDebugCopy.Tag = "@COPY"
        Me.cmDebugCopy.Text = "&Copy"
        Me.cmDebugCopy.UseVisualStyleBackColor = False
        '
        'LbDebugProductName
        '
        Me.LbDebugProductName.AutoSize = True
        Me.LbDebugProductName.BackColor = System.Drawing.SystemColors.Control
        Me.LbDebugProductName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbDebugProductName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbDebugProductName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LbDebugProductName.Location = New System.Drawing.Point(72, 16)
        Me.LbDebugProductName.Name = "LbDebugProductName"
        Me.LbDebugProductName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbDebugProductName.Size = New System.Drawing.Size(130, 14)
        Me.LbDebugProductName.TabIndex = 22
        Me.LbDebugProductName.Text = "LbDebugProductName"
        Me.LbDebugProductName.UseMnemonic = False
        '
        'TxDebugDetails
        '
        Me.TxDebugDetails.AcceptsReturn = True
        Me.TxDebugDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxDebugDetails.BackColor = System.Drawing.SystemColors.Window
        Me.TxDebugDetails.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxDebugDetails.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxDebugDetails.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxDebugDetails.Location = New System.Drawing.Point(8, 56)
        Me.TxDebugDetails.MaxLength = 0
        Me.TxDebugDetails.Multiline = True
        Me.TxDebugDetails.Name = "TxDebugDetails"
        Me.TxDebugDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxDebugDetails.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxDebugDetails.Size = New System.Drawing.Size(664, 217)
        Me.TxDebugDetails.TabIndex = 17
        Me.TxDebugDetails.Tag = "//R"
        Me.TxDebugDetails.Text = "TxDebugDetails"
        Me.TxDebugDetails.WordWrap = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(48, 40)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 21
        Me.PictureBox3.TabStop = False
        '
        'cmDebugSaveToFile
        '
        Me.cmDebugSaveToFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmDebugSaveToFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmDebugSaveToFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmDebugSaveToFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmDebugSaveToFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmDebugSaveToFile.Location = New System.Drawing.Point(312, 281)
        Me.cmDebugSaveToFile.Name = "cmDebugSaveToFile"
        Me.cmDebugSaveToFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmDebugSaveToFile.Size = New System.Drawing.Size(120, 25)
        Me.cmDebugSaveToFile.TabIndex = 20
        Me.cmDebugSaveToFile.Tag = "@FILESAVE&"
        Me.cmDebugSaveToFile.Text = "&Save to File"
        Me.cmDebugSaveToFile.UseVisualStyleBackColor = False
        '
        'tbMessage
        '
        Me.tbMessage.Controls.Add(Me.pcMessageWarning)
        Me.tbMessage.Controls.Add(Me.cmMessageContinue)
        Me.tbMessage.Controls.Add(Me.txMessage)
        Me.tbMessage.Controls.Add(Me.LbMessageTitle)
        Me.tbMessage.Controls.Add(Me.pcMessageInfo)
        Me.tbMessage.Location = New System.Drawing.Point(4, 22)
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.Size = New System.Drawing.Size(688, 319)
        Me.tbMessage.TabIndex = 2
        Me.tbMessage.Text = "Message"
        Me.tbMessage.UseVisualStyleBackColor = True
        '
        'pcMessageWarning
        '
        Me.pcMessageWarning.Cursor = System.Windows.Forms.Cursors.Default
        Me.pcMessageWarning.ErrorImage = Nothing
        Me.pcMessageWarning.Image = CType(resources.GetObject("pcMessageWarning.Image"), System.Drawing.Image)
        Me.pcMessageWarning.Location = New System.Drawing.Point(8, 3)
        Me.pcMessageWarning.Name = "pcMessageWarning"
        Me.pcMessageWarning.Size = New System.Drawing.Size(48, 40)
        Me.pcMessageWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pcMessageWarning.TabIndex = 26
        Me.pcMessageWarning.TabStop = False
        '
        'cmMessageContinue
        '
        Me.cmMessageContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmMessageContinue.Location = New System.Drawing.Point(516, 280)
        Me.cmMessageContinue.Name = "cmMessageContinue"
        Me.cmMessageContinue.Size = New System.Drawing.Size(164, 29)
        Me.cmMessageContinue.TabIndex = 25
        Me.cmMessageContinue.Text = "&OK"
        Me.cmMessageContinue.UseVisualStyleBackColor = True
        '
        'txMessage
        '
        Me.txMessage.AcceptsReturn = True
        Me.txMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txMessage.BackColor = System.Drawing.SystemColors.Window
        Me.txMessage.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txMessage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txMessage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txMessage.Location = New System.Drawing.Point(8, 59)
        Me.txMessage.MaxLength = 0
        Me.txMessage.Multiline = True
        Me.txMessage.Name = "txMessage"
        Me.txMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txMessage.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txMessage.Size = New System.Drawing.Size(668, 215)
        Me.txMessage.TabIndex = 24
        Me.txMessage.Tag = "//R"
        Me.txMessage.WordWrap = False
        '
        'LbMessageTitle
        '
        Me.LbMessageTitle.AutoSize = True
        Me.LbMessageTitle.BackColor = System.Drawing.SystemColors.Control
        Me.LbMessageTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbMessageTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbMessageTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LbMessageTitle.Location = New System.Drawing.Point(74, 22)
        Me.LbMessageTitle.Name = "LbMessageTitle"
        Me.LbMessageTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbMessageTitle.Size = New System.Drawing.Size(31, 14)
        Me.LbMessageTitle.TabIndex = 23
        Me.LbMessageTitle.Text = "Title"
        Me.LbMessageTitle.UseMnemonic = False
        '
        'pcMessageInfo
        '
        Me.pcMessageInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.pcMessageInfo.ErrorImage = Nothing
        Me.pcMessageInfo.Image = CType(resources.GetObject("pcMessageInfo.Image"), System.Drawing.Image)
        Me.pcMessageInfo.Location = New System.Drawing.Point(8, 13)
        Me.pcMessageInfo.Name = "pcMessageInfo"
        Me.pcMessageInfo.Size = New System.Drawing.Size(48, 40)
        Me.pcMessageInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pcMessageInfo.TabIndex = 16
        Me.pcMessageInfo.TabStop = False
        '
        'fmSystemDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(696, 342)
        Me.Controls.Add(Me.tbDialog)
        Me.Name = "fmSystemDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "fmSystemDialog"
        Me.tbDialog.ResumeLayout(False)
        Me.tbSystemWarning.ResumeLayout(False)
        Me.tbSystemWarning.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbDebug.ResumeLayout(False)
        Me.tbDebug.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMessage.ResumeLayout(False)
        Me.tbMessage.PerformLayout()
        CType(Me.pcMessageWarning, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pcMessageInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
