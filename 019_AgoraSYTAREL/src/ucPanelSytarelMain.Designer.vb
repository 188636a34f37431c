<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2122")> _
Partial Class ucPanelSytarelMain
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.lblHeaderLeft = New System.Windows.Forms.Label()
        Me.lblHeaderRight = New System.Windows.Forms.Label()
        Me.lblHeaderBar = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.spcMain = New System.Windows.Forms.SplitContainer()
        Me.IconPanel = New Agora.Console.ucPanelGroupedList()
        Me.spcBottomLeft = New System.Windows.Forms.SplitContainer()
        Me.ucNotes = New Agora.SYTAREL.ucNotesEditor()
        Me.spcBottomRight = New System.Windows.Forms.SplitContainer()
        Me.lblAudit = New System.Windows.Forms.Label()
        Me.lvAudit = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblAuditNone = New System.Windows.Forms.Label()
        Me.lvInformation = New System.Windows.Forms.ListView()
        Me.ItemName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ItemValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblInformation = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelTop.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.spcMain.Panel1.SuspendLayout()
        Me.spcMain.Panel2.SuspendLayout()
        Me.spcMain.SuspendLayout()
        Me.spcBottomLeft.Panel1.SuspendLayout()
        Me.spcBottomLeft.Panel2.SuspendLayout()
        Me.spcBottomLeft.SuspendLayout()
        Me.spcBottomRight.Panel1.SuspendLayout()
        Me.spcBottomRight.Panel2.SuspendLayout()
        Me.spcBottomRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.lblHeaderLeft)
        Me.PanelTop.Controls.Add(Me.lblHeaderRight)
        Me.PanelTop.Controls.Add(Me.lblHeaderBar)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(564, 32)
        Me.PanelTop.TabIndex = 5
        '
        'lblHeaderLeft
        '
        Me.lblHeaderLeft.AutoSize = True
        Me.lblHeaderLeft.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblHeaderLeft.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblHeaderLeft.Location = New System.Drawing.Point(8, 9)
        Me.lblHeaderLeft.Name = "lblHeaderLeft"
        Me.lblHeaderLeft.Size = New System.Drawing.Size(34, 13)
        Me.lblHeaderLeft.TabIndex = 1
        Me.lblHeaderLeft.Text = "         "
        '
        'lblHeaderRight
        '
        Me.lblHeaderRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeaderRight.AutoSize = True
        Me.lblHeaderRight.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblHeaderRight.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblHeaderRight.Location = New System.Drawing.Point(519, 10)
        Me.lblHeaderRight.Name = "lblHeaderRight"
        Me.lblHeaderRight.Size = New System.Drawing.Size(34, 13)
        Me.lblHeaderRight.TabIndex = 2
        Me.lblHeaderRight.Text = "         "
        Me.lblHeaderRight.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblHeaderBar
        '
        Me.lblHeaderBar.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblHeaderBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeaderBar.Location = New System.Drawing.Point(0, 0)
        Me.lblHeaderBar.Name = "lblHeaderBar"
        Me.lblHeaderBar.Size = New System.Drawing.Size(564, 32)
        Me.lblHeaderBar.TabIndex = 0
        Me.lblHeaderBar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.spcMain)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBottom.Location = New System.Drawing.Point(0, 32)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(564, 552)
        Me.PanelBottom.TabIndex = 6
        '
        'spcMain
        '
        Me.spcMain.BackColor = System.Drawing.SystemColors.ControlDark
        Me.spcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcMain.Location = New System.Drawing.Point(0, 0)
        Me.spcMain.Name = "spcMain"
        Me.spcMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcMain.Panel1
        '
        Me.spcMain.Panel1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.spcMain.Panel1.Controls.Add(Me.IconPanel)
        '
        'spcMain.Panel2
        '
        Me.spcMain.Panel2.Controls.Add(Me.spcBottomLeft)
        Me.spcMain.Size = New System.Drawing.Size(564, 552)
        Me.spcMain.SplitterDistance = 397
        Me.spcMain.TabIndex = 2
        '
        'IconPanel
        '
        Me.IconPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IconPanel.BackColor = System.Drawing.SystemColors.Control
        Me.IconPanel.Location = New System.Drawing.Point(0, 0)
        Me.IconPanel.Name = "IconPanel"
        Me.IconPanel.Size = New System.Drawing.Size(564, 396)
        Me.IconPanel.TabIndex = 0
        '
        'spcBottomLeft
        '
        Me.spcBottomLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcBottomLeft.Location = New System.Drawing.Point(0, 0)
        Me.spcBottomLeft.Name = "spcBottomLeft"
        '
        'spcBottomLeft.Panel1
        '
        Me.spcBottomLeft.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.spcBottomLeft.Panel1.Controls.Add(Me.ucNotes)
        '
        'spcBottomLeft.Panel2
        '
        Me.spcBottomLeft.Panel2.Controls.Add(Me.spcBottomRight)
        Me.spcBottomLeft.Size = New System.Drawing.Size(564, 151)
        Me.spcBottomLeft.SplitterDistance = 177
        Me.spcBottomLeft.TabIndex = 0
        '
        'ucNotes
        '
        Me.ucNotes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucNotes.Location = New System.Drawing.Point(-1, 0)
        Me.ucNotes.Name = "ucNotes"
        Me.ucNotes.Size = New System.Drawing.Size(178, 151)
        Me.ucNotes.TabIndex = 0
        Me.ucNotes.Tag = ""
        Me.ucNotes.Workbook = Nothing
        '
        'spcBottomRight
        '
        Me.spcBottomRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcBottomRight.Location = New System.Drawing.Point(0, 0)
        Me.spcBottomRight.Name = "spcBottomRight"
        '
        'spcBottomRight.Panel1
        '
        Me.spcBottomRight.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.spcBottomRight.Panel1.Controls.Add(Me.lblAudit)
        Me.spcBottomRight.Panel1.Controls.Add(Me.lvAudit)
        Me.spcBottomRight.Panel1.Controls.Add(Me.lblAuditNone)
        '
        'spcBottomRight.Panel2
        '
        Me.spcBottomRight.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.spcBottomRight.Panel2.Controls.Add(Me.lvInformation)
        Me.spcBottomRight.Panel2.Controls.Add(Me.lblInformation)
        Me.spcBottomRight.Size = New System.Drawing.Size(383, 151)
        Me.spcBottomRight.SplitterDistance = 160
        Me.spcBottomRight.TabIndex = 0
        '
        'lblAudit
        '
        Me.lblAudit.AutoSize = True
        Me.lblAudit.Location = New System.Drawing.Point(3, 6)
        Me.lblAudit.Name = "lblAudit"
        Me.lblAudit.Size = New System.Drawing.Size(31, 13)
        Me.lblAudit.TabIndex = 0
        Me.lblAudit.Tag = "@BGT_AUDITING"
        Me.lblAudit.Text = "Audit"
        '
        'lvAudit
        '
        Me.lvAudit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvAudit.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.lvAudit.FullRowSelect = True
        Me.lvAudit.GridLines = True
        Me.lvAudit.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAudit.HideSelection = False
        Me.lvAudit.Location = New System.Drawing.Point(3, 25)
        Me.lvAudit.MultiSelect = False
        Me.lvAudit.Name = "lvAudit"
        Me.lvAudit.ShowGroups = False
        Me.lvAudit.ShowItemToolTips = True
        Me.lvAudit.Size = New System.Drawing.Size(154, 123)
        Me.lvAudit.TabIndex = 1
        Me.lvAudit.UseCompatibleStateImageBehavior = False
        Me.lvAudit.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Tag = "@DATE"
        Me.ColumnHeader5.Text = "Date"
        Me.ColumnHeader5.Width = 50
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Tag = "@MESSAGE"
        Me.ColumnHeader7.Text = "Message"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Tag = "@USER"
        Me.ColumnHeader8.Text = "User"
        Me.ColumnHeader8.Width = 50
        '
        'lblAuditNone
        '
        Me.lblAuditNone.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAuditNone.Location = New System.Drawing.Point(5, 27)
        Me.lblAuditNone.Name = "lblAuditNone"
        Me.lblAuditNone.Size = New System.Drawing.Size(150, 119)
        Me.lblAuditNone.TabIndex = 11
        Me.lblAuditNone.Text = "There are no audit records for the selected item"
        Me.lblAuditNone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvInformation
        '
        Me.lvInformation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvInformation.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ItemName, Me.ItemValue})
        Me.lvInformation.FullRowSelect = True
        Me.lvInformation.GridLines = True
        Me.lvInformation.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvInformation.HideSelection = False
        Me.lvInformation.Location = New System.Drawing.Point(3, 25)
        Me.lvInformation.MultiSelect = False
        Me.lvInformation.Name = "lvInformation"
        Me.lvInformation.ShowGroups = False
        Me.lvInformation.ShowItemToolTips = True
        Me.lvInformation.Size = New System.Drawing.Size(213, 123)
        Me.lvInformation.TabIndex = 1
        Me.lvInformation.UseCompatibleStateImageBehavior = False
        Me.lvInformation.View = System.Windows.Forms.View.Details
        '
        'ItemName
        '
        Me.ItemName.Tag = "@NAME"
        Me.ItemName.Text = "Name"
        Me.ItemName.Width = 98
        '
        'ItemValue
        '
        Me.ItemValue.Tag = "@VALUE"
        Me.ItemValue.Text = "Value"
        Me.ItemValue.Width = 116
        '
        'lblInformation
        '
        Me.lblInformation.AutoSize = True
        Me.lblInformation.Location = New System.Drawing.Point(6, 6)
        Me.lblInformation.Name = "lblInformation"
        Me.lblInformation.Size = New System.Drawing.Size(59, 13)
        Me.lblInformation.TabIndex = 0
        Me.lblInformation.Tag = "@INFO"
        Me.lblInformation.Text = "Information"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 0
        '
        'ucPanelSytarelMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "ucPanelSytarelMain"
        Me.Size = New System.Drawing.Size(564, 584)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.spcMain.Panel1.ResumeLayout(False)
        Me.spcMain.Panel2.ResumeLayout(False)
        Me.spcMain.ResumeLayout(False)
        Me.spcBottomLeft.Panel1.ResumeLayout(False)
        Me.spcBottomLeft.Panel2.ResumeLayout(False)
        Me.spcBottomLeft.ResumeLayout(False)
        Me.spcBottomRight.Panel1.ResumeLayout(False)
        Me.spcBottomRight.Panel1.PerformLayout()
        Me.spcBottomRight.Panel2.ResumeLayout(False)
        Me.spcBottomRight.Panel2.PerformLayout()
        Me.spcBottomRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Public WithEvents lblHeaderLeft As System.Windows.Forms.Label
    Public WithEvents lblHeaderRight As System.Windows.Forms.Label
    Friend WithEvents lblHeaderBar As System.Windows.Forms.Label
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents spcMain As System.Windows.Forms.SplitContainer
    Friend WithEvents IconPanel As Console.ucPanelGroupedList
    Friend WithEvents spcBottomLeft As System.Windows.Forms.SplitContainer
    Friend WithEvents spcBottomRight As System.Windows.Forms.SplitContainer
    Friend WithEvents lblAudit As System.Windows.Forms.Label
    Friend WithEvents lvAudit As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblAuditNone As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ucNotes As ucNotesEditor
    Friend WithEvents lblInformation As System.Windows.Forms.Label
    Friend WithEvents lvInformation As System.Windows.Forms.ListView
    Friend WithEvents ItemName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ItemValue As System.Windows.Forms.ColumnHeader

End Class
