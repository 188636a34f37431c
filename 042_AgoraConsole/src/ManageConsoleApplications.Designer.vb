<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManageConsoleApplications
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("aaa")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("bbb")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("aaa")
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("bbb")
        Me.lvConsoleApplications = New System.Windows.Forms.ListView()
        Me.ColumnHeaderApplicationName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblConsoleApplications = New System.Windows.Forms.Label()
        Me.cmdAssistTop = New System.Windows.Forms.Button()
        Me.lblSelection = New System.Windows.Forms.Label()
        Me.lvSelection = New System.Windows.Forms.ListView()
        Me.ColumnHeaderSelection = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdAssistUp = New System.Windows.Forms.Button()
        Me.cmdAssistDown = New System.Windows.Forms.Button()
        Me.cmdAssistBottom = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        'lvConsoleApplications
        Me.lvConsoleApplications.AllowDrop = True
        Me.lvConsoleApplications.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvConsoleApplications.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderApplicationName})
        Me.lvConsoleApplications.FullRowSelect = True
        Me.lvConsoleApplications.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvConsoleApplications.HideSelection = False
        Me.lvConsoleApplications.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.lvConsoleApplications.Location = New System.Drawing.Point(15, 29)
        Me.lvConsoleApplications.Name = "lvConsoleApplications"
        Me.lvConsoleApplications.Size = New System.Drawing.Size(344, 138)
        Me.lvConsoleApplications.TabIndex = 0
        Me.lvConsoleApplications.UseCompatibleStateImageBehavior = False
        Me.lvConsoleApplications.View = System.Windows.Forms.View.Details
        'ColumnHeaderApplicationName
        Me.ColumnHeaderApplicationName.Text = "Application Name"
        Me.ColumnHeaderApplicationName.Width = 169
        'lblConsoleApplications
        Me.lblConsoleApplications.AutoSize = True
        Me.lblConsoleApplications.Location = New System.Drawing.Point(12, 9)
        Me.lblConsoleApplications.Name = "lblConsoleApplications"
        Me.lblConsoleApplications.Size = New System.Drawing.Size(105, 13)
        Me.lblConsoleApplications.TabIndex = 1
        Me.lblConsoleApplications.Text = "Console Applications"
        'cmdAssistTop
        Me.cmdAssistTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistTop.Location = New System.Drawing.Point(369, 29)
        Me.cmdAssistTop.Name = "cmdAssistTop"
        Me.cmdAssistTop.Size = New System.Drawing.Size(26, 26)
        Me.cmdAssistTop.TabIndex = 2
        Me.cmdAssistTop.UseVisualStyleBackColor = True
        'lblSelection
        Me.lblSelection.AutoSize = True
        Me.lblSelection.Location = New System.Drawing.Point(12, 179)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(70, 13)
        Me.lblSelection.TabIndex = 4
        Me.lblSelection.Text = "Selection List"
        'lvSelection
        Me.lvSelection.AllowDrop = True
        Me.lvSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSelection.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderSelection})
        Me.lvSelection.FullRowSelect = True
        Me.lvSelection.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvSelection.HideSelection = False
        Me.lvSelection.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem3, ListViewItem4})
        Me.lvSelection.Location = New System.Drawing.Point(15, 199)
        Me.lvSelection.Name = "lvSelection"
        Me.lvSelection.Size = New System.Drawing.Size(344, 160)
        Me.lvSelection.TabIndex = 3
        Me.lvSelection.UseCompatibleStateImageBehavior = False
        Me.lvSelection.View = System.Windows.Forms.View.Details
        'ColumnHeaderSelection
        Me.ColumnHeaderSelection.Text = "Application Name"
        Me.ColumnHeaderSelection.Width = 169
        'cmdOk
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(403, 29)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(96, 26)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Tag = "@OK&"
        Me.cmdOk.Text = "&OK"
        'cmdCancel
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(403, 55)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 26)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Tag = "@CANCEL&"
        Me.cmdCancel.Text = "&Cancel"
        'cmdHelp
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(403, 81)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 26)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.Tag = "@HELP&"
        Me.cmdHelp.Text = "Help"
        'cmdAssistUp
        Me.cmdAssistUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistUp.Location = New System.Drawing.Point(369, 55)
        Me.cmdAssistUp.Name = "cmdAssistUp"
        Me.cmdAssistUp.Size = New System.Drawing.Size(26, 26)
        Me.cmdAssistUp.TabIndex = 2
        Me.cmdAssistUp.UseVisualStyleBackColor = True
        'cmdAssistDown
        Me.cmdAssistDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistDown.Location = New System.Drawing.Point(369, 81)
        Me.cmdAssistDown.Name = "cmdAssistDown"
        Me.cmdAssistDown.Size = New System.Drawing.Size(26, 26)
        Me.cmdAssistDown.TabIndex = 2
        Me.cmdAssistDown.UseVisualStyleBackColor = True
        'cmdAssistBottom
        Me.cmdAssistBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistBottom.Location = New System.Drawing.Point(369, 107)
        Me.cmdAssistBottom.Name = "cmdAssistBottom"
        Me.cmdAssistBottom.Size = New System.Drawing.Size(26, 26)
        Me.cmdAssistBottom.TabIndex = 2
        Me.cmdAssistBottom.UseVisualStyleBackColor = True
        'ManageConsoleApplications
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 372)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.lblSelection)
        Me.Controls.Add(Me.lvSelection)
        Me.Controls.Add(Me.cmdAssistBottom)
        Me.Controls.Add(Me.cmdAssistDown)
        Me.Controls.Add(Me.cmdAssistUp)
        Me.Controls.Add(Me.cmdAssistTop)
        Me.Controls.Add(Me.lblConsoleApplications)
        Me.Controls.Add(Me.lvConsoleApplications)
        Me.MinimumSize = New System.Drawing.Size(519, 406)
        Me.Name = "ManageConsoleApplications"
        Me.Text = "ManageConsoleApplications"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvConsoleApplications As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderApplicationName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblConsoleApplications As System.Windows.Forms.Label
    Friend WithEvents cmdAssistTop As System.Windows.Forms.Button
    Friend WithEvents lblSelection As System.Windows.Forms.Label
    Friend WithEvents lvSelection As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderSelection As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdAssistUp As System.Windows.Forms.Button
    Friend WithEvents cmdAssistDown As System.Windows.Forms.Button
    Friend WithEvents cmdAssistBottom As System.Windows.Forms.Button
End Class
