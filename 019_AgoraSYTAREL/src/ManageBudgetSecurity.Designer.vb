Partial Class ManageBudgetSecurity
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManageBudgetSecurity))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdReport = New System.Windows.Forms.Button
        Me.chkAddUsers = New System.Windows.Forms.CheckBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.tvBudgetItems = New Agora.Needle.NeedleTreeView
        Me.lblBudgetItem = New System.Windows.Forms.Label
        Me.splVerticalLeft = New System.Windows.Forms.Splitter
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.frmOptions = New System.Windows.Forms.GroupBox
        Me.frmLine = New System.Windows.Forms.GroupBox
        Me.chkCopySecuritySettings = New System.Windows.Forms.CheckBox
        Me.chkCopyToChildren = New System.Windows.Forms.CheckBox
        Me.chkCopyToSiblings = New System.Windows.Forms.CheckBox
        Me.pnlSettings = New System.Windows.Forms.Panel
        Me.lblSettings = New System.Windows.Forms.Label
        Me.splVerticalRight = New System.Windows.Forms.Splitter
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lvUsers = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdAssistUsersDelete = New System.Windows.Forms.Button
        Me.lblUsers = New System.Windows.Forms.Label
        Me.cmdAssistUsersPlus = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.frmOptions.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdHelp)
        Me.Panel1.Controls.Add(Me.cmdApply)
        Me.Panel1.Controls.Add(Me.cmdClose)
        Me.Panel1.Controls.Add(Me.cmdReport)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 383)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(792, 44)
        Me.Panel1.TabIndex = 1
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(504, 4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(88, 32)
        Me.cmdHelp.TabIndex = 1
        Me.cmdHelp.Tag = "@HELP&"
        Me.cmdHelp.Text = "Help"
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdApply.Location = New System.Drawing.Point(696, 4)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(88, 32)
        Me.cmdApply.TabIndex = 3
        Me.cmdApply.Tag = "@APPLY&"
        Me.cmdApply.Text = "&Apply"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(600, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "Close"
        '
        'cmdReport
        '
        Me.cmdReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdReport.Location = New System.Drawing.Point(408, 4)
        Me.cmdReport.Name = "cmdReport"
        Me.cmdReport.Size = New System.Drawing.Size(88, 32)
        Me.cmdReport.TabIndex = 0
        Me.cmdReport.Tag = "@REPORT&"
        Me.cmdReport.Text = "&Report"
        '
        'chkAddUsers
        '
        Me.chkAddUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAddUsers.BackColor = System.Drawing.SystemColors.ControlLight
        Me.chkAddUsers.Location = New System.Drawing.Point(8, 112)
        Me.chkAddUsers.Name = "chkAddUsers"
        Me.chkAddUsers.Size = New System.Drawing.Size(232, 32)
        Me.chkAddUsers.TabIndex = 4
        Me.chkAddUsers.Tag = "@USERS_ADDDESC"
        Me.chkAddUsers.Text = "Add Users to all descendants of this item"
        Me.chkAddUsers.UseVisualStyleBackColor = False
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 380)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(792, 3)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tvBudgetItems)
        Me.Panel2.Controls.Add(Me.lblBudgetItem)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(240, 380)
        Me.Panel2.TabIndex = 0
        '
        'tvBudgetItems
        '
        Me.tvBudgetItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvBudgetItems.Location = New System.Drawing.Point(8, 28)
        Me.tvBudgetItems.Name = "tvBudgetItems"
        Me.tvBudgetItems.ShowNodeToolTips = True
        Me.tvBudgetItems.Size = New System.Drawing.Size(232, 349)
        Me.tvBudgetItems.TabIndex = 1
        '
        'lblBudgetItem
        '
        Me.lblBudgetItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBudgetItem.Location = New System.Drawing.Point(8, 4)
        Me.lblBudgetItem.Name = "lblBudgetItem"
        Me.lblBudgetItem.Size = New System.Drawing.Size(208, 20)
        Me.lblBudgetItem.TabIndex = 0
        Me.lblBudgetItem.Tag = "@BUDGET_ITEM"
        Me.lblBudgetItem.Text = "Budget Item"
        Me.lblBudgetItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splVerticalLeft
        '
        Me.splVerticalLeft.Location = New System.Drawing.Point(240, 0)
        Me.splVerticalLeft.Name = "splVerticalLeft"
        Me.splVerticalLeft.Size = New System.Drawing.Size(8, 380)
        Me.splVerticalLeft.TabIndex = 3
        Me.splVerticalLeft.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.frmOptions)
        Me.Panel4.Controls.Add(Me.pnlSettings)
        Me.Panel4.Controls.Add(Me.lblSettings)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(536, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(256, 380)
        Me.Panel4.TabIndex = 3
        '
        'frmOptions
        '
        Me.frmOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frmOptions.Controls.Add(Me.frmLine)
        Me.frmOptions.Controls.Add(Me.chkCopySecuritySettings)
        Me.frmOptions.Controls.Add(Me.chkAddUsers)
        Me.frmOptions.Controls.Add(Me.chkCopyToChildren)
        Me.frmOptions.Controls.Add(Me.chkCopyToSiblings)
        Me.frmOptions.Location = New System.Drawing.Point(0, 8)
        Me.frmOptions.Name = "frmOptions"
        Me.frmOptions.Size = New System.Drawing.Size(248, 152)
        Me.frmOptions.TabIndex = 0
        Me.frmOptions.TabStop = False
        Me.frmOptions.Tag = "@OPTIONS"
        Me.frmOptions.Text = "Options"
        '
        'frmLine
        '
        Me.frmLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frmLine.Location = New System.Drawing.Point(8, 100)
        Me.frmLine.Name = "frmLine"
        Me.frmLine.Size = New System.Drawing.Size(232, 4)
        Me.frmLine.TabIndex = 3
        Me.frmLine.TabStop = False
        '
        'chkCopySecuritySettings
        '
        Me.chkCopySecuritySettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCopySecuritySettings.BackColor = System.Drawing.SystemColors.ControlLight
        Me.chkCopySecuritySettings.Location = New System.Drawing.Point(8, 16)
        Me.chkCopySecuritySettings.Name = "chkCopySecuritySettings"
        Me.chkCopySecuritySettings.Size = New System.Drawing.Size(232, 32)
        Me.chkCopySecuritySettings.TabIndex = 0
        Me.chkCopySecuritySettings.Tag = "@SEC_COPYTO"
        Me.chkCopySecuritySettings.Text = "Copy security settings to:"
        Me.chkCopySecuritySettings.UseVisualStyleBackColor = False
        '
        'chkCopyToChildren
        '
        Me.chkCopyToChildren.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCopyToChildren.Location = New System.Drawing.Point(24, 48)
        Me.chkCopyToChildren.Name = "chkCopyToChildren"
        Me.chkCopyToChildren.Size = New System.Drawing.Size(216, 24)
        Me.chkCopyToChildren.TabIndex = 1
        Me.chkCopyToChildren.Tag = "@BGT_DESCENDNTS"
        Me.chkCopyToChildren.Text = "All descendants of this item"
        '
        'chkCopyToSiblings
        '
        Me.chkCopyToSiblings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCopyToSiblings.Location = New System.Drawing.Point(24, 72)
        Me.chkCopyToSiblings.Name = "chkCopyToSiblings"
        Me.chkCopyToSiblings.Size = New System.Drawing.Size(216, 24)
        Me.chkCopyToSiblings.TabIndex = 2
        Me.chkCopyToSiblings.Tag = "@BGT_THISLEVEL"
        Me.chkCopyToSiblings.Text = "All other items on this level"
        '
        'pnlSettings
        '
        Me.pnlSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSettings.AutoScroll = True
        Me.pnlSettings.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSettings.Location = New System.Drawing.Point(0, 192)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(248, 181)
        Me.pnlSettings.TabIndex = 2
        '
        'lblSettings
        '
        Me.lblSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSettings.Location = New System.Drawing.Point(0, 168)
        Me.lblSettings.Name = "lblSettings"
        Me.lblSettings.Size = New System.Drawing.Size(240, 20)
        Me.lblSettings.TabIndex = 1
        Me.lblSettings.Tag = "@BUDGET_ITEMPER"
        Me.lblSettings.Text = "Budget Item Permissions"
        Me.lblSettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splVerticalRight
        '
        Me.splVerticalRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.splVerticalRight.Location = New System.Drawing.Point(528, 0)
        Me.splVerticalRight.Name = "splVerticalRight"
        Me.splVerticalRight.Size = New System.Drawing.Size(8, 380)
        Me.splVerticalRight.TabIndex = 9
        Me.splVerticalRight.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lvUsers)
        Me.Panel3.Controls.Add(Me.cmdAssistUsersDelete)
        Me.Panel3.Controls.Add(Me.lblUsers)
        Me.Panel3.Controls.Add(Me.cmdAssistUsersPlus)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(248, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(280, 380)
        Me.Panel3.TabIndex = 2
        '
        'lvUsers
        '
        Me.lvUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvUsers.FullRowSelect = True
        Me.lvUsers.HideSelection = False
        Me.lvUsers.Location = New System.Drawing.Point(0, 28)
        Me.lvUsers.Name = "lvUsers"
        Me.lvUsers.ShowItemToolTips = True
        Me.lvUsers.Size = New System.Drawing.Size(280, 349)
        Me.lvUsers.StateImageList = Me.ImageList1
        Me.lvUsers.TabIndex = 1
        Me.lvUsers.UseCompatibleStateImageBehavior = False
        Me.lvUsers.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Tag = "@USER"
        Me.ColumnHeader1.Text = "User"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = "@NAME"
        Me.ColumnHeader2.Text = "Name"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Tag = "@PROFILE"
        Me.ColumnHeader3.Text = "Profile'"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Tag = "@SITE_CODE"
        Me.ColumnHeader4.Text = "Site"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'cmdAssistUsersDelete
        '
        Me.cmdAssistUsersDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistUsersDelete.Location = New System.Drawing.Point(256, 3)
        Me.cmdAssistUsersDelete.Name = "cmdAssistUsersDelete"
        Me.cmdAssistUsersDelete.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistUsersDelete.TabIndex = 3
        Me.cmdAssistUsersDelete.Text = "D"
        '
        'lblUsers
        '
        Me.lblUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUsers.Location = New System.Drawing.Point(0, 4)
        Me.lblUsers.Name = "lblUsers"
        Me.lblUsers.Size = New System.Drawing.Size(176, 20)
        Me.lblUsers.TabIndex = 0
        Me.lblUsers.Tag = "@USER_WORKAREA"
        Me.lblUsers.Text = "User Work Area"
        Me.lblUsers.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistUsersPlus
        '
        Me.cmdAssistUsersPlus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistUsersPlus.Location = New System.Drawing.Point(233, 3)
        Me.cmdAssistUsersPlus.Name = "cmdAssistUsersPlus"
        Me.cmdAssistUsersPlus.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistUsersPlus.TabIndex = 2
        Me.cmdAssistUsersPlus.Text = "+"
        '
        'ManageBudgetSecurity
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 427)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.splVerticalRight)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.splVerticalLeft)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.MinimumSize = New System.Drawing.Size(800, 461)
        Me.Name = "ManageBudgetSecurity"
        Me.Text = "Manage Security"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.frmOptions.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tvBudgetItems As Needle.NeedleTreeView
    Friend WithEvents lvUsers As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents chkAddUsers As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents lblSettings As System.Windows.Forms.Label
    Friend WithEvents lblBudgetItem As System.Windows.Forms.Label
    Friend WithEvents splVerticalLeft As System.Windows.Forms.Splitter
    Friend WithEvents splVerticalRight As System.Windows.Forms.Splitter
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblUsers As System.Windows.Forms.Label
    Friend WithEvents cmdAssistUsersPlus As System.Windows.Forms.Button
    Friend WithEvents cmdAssistUsersDelete As System.Windows.Forms.Button
    Friend WithEvents cmdReport As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents frmOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkCopySecuritySettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkCopyToChildren As System.Windows.Forms.CheckBox
    Friend WithEvents chkCopyToSiblings As System.Windows.Forms.CheckBox
    Friend WithEvents frmLine As System.Windows.Forms.GroupBox
End Class
