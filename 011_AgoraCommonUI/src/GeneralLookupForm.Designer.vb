<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeneralLookupForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GeneralLookupForm))
        Me.LvLookup = New System.Windows.Forms.ListView()
        Me.cmCancel = New System.Windows.Forms.Button()
        Me.cmOK = New System.Windows.Forms.Button()
        Me.gpSelection = New System.Windows.Forms.GroupBox()
        Me.LbCodeTo = New System.Windows.Forms.Label()
        Me.LbCodeFrom = New System.Windows.Forms.Label()
        Me.TxCodeTo = New System.Windows.Forms.TextBox()
        Me.TxCodeFrom = New System.Windows.Forms.TextBox()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.gpTools = New System.Windows.Forms.GroupBox()
        Me.tbOptions = New System.Windows.Forms.ToolStrip()
        Me.ToolViewRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolEditClear = New System.Windows.Forms.ToolStripButton()
        Me.ToolEditFind = New System.Windows.Forms.ToolStripButton()
        Me.ToolCopy = New System.Windows.Forms.ToolStripButton()
        Me.lblLineWiper = New System.Windows.Forms.Label()
        Me.gpSelection.SuspendLayout()
        Me.gpTools.SuspendLayout()
        Me.tbOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'LvLookup
        '
        Me.LvLookup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LvLookup.FullRowSelect = True
        Me.LvLookup.Location = New System.Drawing.Point(12, 12)
        Me.LvLookup.Name = "LvLookup"
        Me.LvLookup.Size = New System.Drawing.Size(326, 422)
        Me.LvLookup.TabIndex = 1
        Me.LvLookup.UseCompatibleStateImageBehavior = False
        Me.LvLookup.View = System.Windows.Forms.View.Details
        '
        'cmCancel
        '
        Me.cmCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmCancel.Location = New System.Drawing.Point(348, 43)
        Me.cmCancel.Name = "cmCancel"
        Me.cmCancel.Size = New System.Drawing.Size(143, 26)
        Me.cmCancel.TabIndex = 3
        Me.cmCancel.Tag = "@CANCEL&"
        Me.cmCancel.Text = "&Cancel"
        Me.cmCancel.UseVisualStyleBackColor = True
        '
        'cmOK
        '
        Me.cmOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmOK.Location = New System.Drawing.Point(348, 12)
        Me.cmOK.Name = "cmOK"
        Me.cmOK.Size = New System.Drawing.Size(143, 25)
        Me.cmOK.TabIndex = 2
        Me.cmOK.Tag = "@OK&"
        Me.cmOK.Text = "&OK"
        Me.cmOK.UseVisualStyleBackColor = True
        '
        'gpSelection
        '
        Me.gpSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpSelection.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.gpSelection.Controls.Add(Me.LbCodeTo)
        Me.gpSelection.Controls.Add(Me.LbCodeFrom)
        Me.gpSelection.Controls.Add(Me.TxCodeTo)
        Me.gpSelection.Controls.Add(Me.TxCodeFrom)
        Me.gpSelection.Location = New System.Drawing.Point(348, 137)
        Me.gpSelection.Name = "gpSelection"
        Me.gpSelection.Size = New System.Drawing.Size(143, 116)
        Me.gpSelection.TabIndex = 0
        Me.gpSelection.TabStop = False
        '
        'LbCodeTo
        '
        Me.LbCodeTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbCodeTo.AutoSize = True
        Me.LbCodeTo.Location = New System.Drawing.Point(6, 61)
        Me.LbCodeTo.Name = "LbCodeTo"
        Me.LbCodeTo.Size = New System.Drawing.Size(20, 13)
        Me.LbCodeTo.TabIndex = 2
        Me.LbCodeTo.Tag = "@TO"
        Me.LbCodeTo.Text = "To"
        '
        'LbCodeFrom
        '
        Me.LbCodeFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbCodeFrom.AutoSize = True
        Me.LbCodeFrom.Location = New System.Drawing.Point(5, 16)
        Me.LbCodeFrom.Name = "LbCodeFrom"
        Me.LbCodeFrom.Size = New System.Drawing.Size(30, 13)
        Me.LbCodeFrom.TabIndex = 0
        Me.LbCodeFrom.Tag = "@FROM"
        Me.LbCodeFrom.Text = "From"
        '
        'TxCodeTo
        '
        Me.TxCodeTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxCodeTo.Location = New System.Drawing.Point(9, 78)
        Me.TxCodeTo.Name = "TxCodeTo"
        Me.TxCodeTo.Size = New System.Drawing.Size(125, 20)
        Me.TxCodeTo.TabIndex = 3
        '
        'TxCodeFrom
        '
        Me.TxCodeFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxCodeFrom.Location = New System.Drawing.Point(9, 34)
        Me.TxCodeFrom.Name = "TxCodeFrom"
        Me.TxCodeFrom.Size = New System.Drawing.Size(126, 20)
        Me.TxCodeFrom.TabIndex = 1
        '
        'gpTools
        '
        Me.gpTools.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpTools.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.gpTools.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.gpTools.Controls.Add(Me.tbOptions)
        Me.gpTools.Location = New System.Drawing.Point(348, 72)
        Me.gpTools.Margin = New System.Windows.Forms.Padding(0)
        Me.gpTools.Name = "gpTools"
        Me.gpTools.Size = New System.Drawing.Size(143, 45)
        Me.gpTools.TabIndex = 4
        Me.gpTools.TabStop = False
        '
        'tbOptions
        '
        Me.tbOptions.Dock = System.Windows.Forms.DockStyle.None
        Me.tbOptions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolViewRefresh, Me.ToolEditClear, Me.ToolEditFind, Me.ToolCopy})
        Me.tbOptions.Location = New System.Drawing.Point(9, 13)
        Me.tbOptions.Name = "tbOptions"
        Me.tbOptions.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tbOptions.Size = New System.Drawing.Size(95, 25)
        Me.tbOptions.TabIndex = 0
        Me.tbOptions.Text = "Toolbar"
        '
        'ToolViewRefresh
        '
        Me.ToolViewRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolViewRefresh.Image = CType(resources.GetObject("ToolViewRefresh.Image"), System.Drawing.Image)
        Me.ToolViewRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolViewRefresh.Name = "ToolViewRefresh"
        Me.ToolViewRefresh.Size = New System.Drawing.Size(23, 22)
        Me.ToolViewRefresh.Tag = "@REFRESH&"
        Me.ToolViewRefresh.Text = "Refresh"
        '
        'ToolEditClear
        '
        Me.ToolEditClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolEditClear.Image = CType(resources.GetObject("ToolEditClear.Image"), System.Drawing.Image)
        Me.ToolEditClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolEditClear.Name = "ToolEditClear"
        Me.ToolEditClear.Size = New System.Drawing.Size(23, 22)
        Me.ToolEditClear.Tag = "@CLEAR& &r"
        Me.ToolEditClear.Text = "Clear"
        '
        'ToolEditFind
        '
        Me.ToolEditFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolEditFind.Image = CType(resources.GetObject("ToolEditFind.Image"), System.Drawing.Image)
        Me.ToolEditFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolEditFind.Name = "ToolEditFind"
        Me.ToolEditFind.Size = New System.Drawing.Size(23, 22)
        Me.ToolEditFind.Tag = "@FIND&"
        Me.ToolEditFind.Text = "Find"
        '
        'ToolCopy
        '
        Me.ToolCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolCopy.Image = CType(resources.GetObject("ToolCopy.Image"), System.Drawing.Image)
        Me.ToolCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolCopy.Name = "ToolCopy"
        Me.ToolCopy.Size = New System.Drawing.Size(23, 22)
        Me.ToolCopy.Tag = "@COPY_WIN_CLIP"
        Me.ToolCopy.Text = "Copy"
        '
        'lblLineWiper
        '
        Me.lblLineWiper.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLineWiper.Location = New System.Drawing.Point(355, 106)
        Me.lblLineWiper.Name = "lblLineWiper"
        Me.lblLineWiper.Size = New System.Drawing.Size(130, 5)
        Me.lblLineWiper.TabIndex = 5
        '
        'GeneralLookupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 446)
        Me.Controls.Add(Me.lblLineWiper)
        Me.Controls.Add(Me.gpTools)
        Me.Controls.Add(Me.gpSelection)
        Me.Controls.Add(Me.cmCancel)
        Me.Controls.Add(Me.cmOK)
        Me.Controls.Add(Me.LvLookup)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(371, 300)
        Me.Name = "GeneralLookupForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "508, 480"
        Me.Text = "General Lookup"
        Me.gpSelection.ResumeLayout(False)
        Me.gpSelection.PerformLayout()
        Me.gpTools.ResumeLayout(False)
        Me.gpTools.PerformLayout()
        Me.tbOptions.ResumeLayout(False)
        Me.tbOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LvLookup As System.Windows.Forms.ListView
    Friend WithEvents cmCancel As System.Windows.Forms.Button
    Friend WithEvents cmOK As System.Windows.Forms.Button
    Friend WithEvents gpSelection As System.Windows.Forms.GroupBox
    Friend WithEvents LbCodeTo As System.Windows.Forms.Label
    Friend WithEvents LbCodeFrom As System.Windows.Forms.Label
    Friend WithEvents TxCodeTo As System.Windows.Forms.TextBox
    Friend WithEvents TxCodeFrom As System.Windows.Forms.TextBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents gpTools As System.Windows.Forms.GroupBox
    Friend WithEvents tbOptions As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolViewRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolEditClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolEditFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblLineWiper As System.Windows.Forms.Label

End Class
