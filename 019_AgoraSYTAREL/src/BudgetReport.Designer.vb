<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetReport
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
        Me.grpOptions = New System.Windows.Forms.GroupBox()
        Me.chkIncludeHistory = New System.Windows.Forms.CheckBox()
        Me.chkIncludeNotes = New System.Windows.Forms.CheckBox()
        Me.grpNodes = New System.Windows.Forms.GroupBox()
        Me.optSelectedNodeAndDescendants = New System.Windows.Forms.RadioButton()
        Me.optSelectedNode = New System.Windows.Forms.RadioButton()
        Me.cmdPrintPreview = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.tvBudgetItem = New Agora.Needle.NeedleTreeView()
        Me.grpOptions.SuspendLayout()
        Me.grpNodes.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.chkIncludeHistory)
        Me.grpOptions.Controls.Add(Me.chkIncludeNotes)
        Me.grpOptions.Location = New System.Drawing.Point(10, 86)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(279, 69)
        Me.grpOptions.TabIndex = 21
        Me.grpOptions.TabStop = False
        Me.grpOptions.Tag = "@OPTIONS"
        Me.grpOptions.Text = "Options"
        '
        'chkIncludeHistory
        '
        Me.chkIncludeHistory.AutoSize = True
        Me.chkIncludeHistory.Location = New System.Drawing.Point(10, 42)
        Me.chkIncludeHistory.Name = "chkIncludeHistory"
        Me.chkIncludeHistory.Size = New System.Drawing.Size(94, 17)
        Me.chkIncludeHistory.TabIndex = 2
        Me.chkIncludeHistory.Tag = "@BGT_PRTHIST"
        Me.chkIncludeHistory.Text = "Include history"
        Me.chkIncludeHistory.UseVisualStyleBackColor = True
        '
        'chkIncludeNotes
        '
        Me.chkIncludeNotes.AutoSize = True
        Me.chkIncludeNotes.Location = New System.Drawing.Point(10, 19)
        Me.chkIncludeNotes.Name = "chkIncludeNotes"
        Me.chkIncludeNotes.Size = New System.Drawing.Size(90, 17)
        Me.chkIncludeNotes.TabIndex = 1
        Me.chkIncludeNotes.Tag = "@BGT_PRTNOTES"
        Me.chkIncludeNotes.Text = "Include notes"
        Me.chkIncludeNotes.UseVisualStyleBackColor = True
        '
        'grpNodes
        '
        Me.grpNodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpNodes.Controls.Add(Me.optSelectedNodeAndDescendants)
        Me.grpNodes.Controls.Add(Me.optSelectedNode)
        Me.grpNodes.Location = New System.Drawing.Point(10, 7)
        Me.grpNodes.Name = "grpNodes"
        Me.grpNodes.Size = New System.Drawing.Size(279, 73)
        Me.grpNodes.TabIndex = 20
        Me.grpNodes.TabStop = False
        Me.grpNodes.Tag = "@NODES"
        Me.grpNodes.Text = "Nodes"
        '
        'optSelectedNodeAndDescendants
        '
        Me.optSelectedNodeAndDescendants.AutoSize = True
        Me.optSelectedNodeAndDescendants.Location = New System.Drawing.Point(10, 42)
        Me.optSelectedNodeAndDescendants.Name = "optSelectedNodeAndDescendants"
        Me.optSelectedNodeAndDescendants.Size = New System.Drawing.Size(179, 17)
        Me.optSelectedNodeAndDescendants.TabIndex = 1
        Me.optSelectedNodeAndDescendants.Tag = "@NODE_SEL_DESC"
        Me.optSelectedNodeAndDescendants.Text = "Selected node and descendants"
        Me.optSelectedNodeAndDescendants.UseVisualStyleBackColor = True
        '
        'optSelectedNode
        '
        Me.optSelectedNode.AutoSize = True
        Me.optSelectedNode.Checked = True
        Me.optSelectedNode.Location = New System.Drawing.Point(10, 19)
        Me.optSelectedNode.Name = "optSelectedNode"
        Me.optSelectedNode.Size = New System.Drawing.Size(94, 17)
        Me.optSelectedNode.TabIndex = 0
        Me.optSelectedNode.TabStop = True
        Me.optSelectedNode.Tag = "@NODE_SEL"
        Me.optSelectedNode.Text = "Selected node"
        Me.optSelectedNode.UseVisualStyleBackColor = True
        '
        'cmdPrintPreview
        '
        Me.cmdPrintPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrintPreview.Location = New System.Drawing.Point(298, 51)
        Me.cmdPrintPreview.Name = "cmdPrintPreview"
        Me.cmdPrintPreview.Size = New System.Drawing.Size(88, 32)
        Me.cmdPrintPreview.TabIndex = 19
        Me.cmdPrintPreview.Tag = "@PRINT_PREVIEW &v"
        Me.cmdPrintPreview.Text = "Print Pre&view"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(204, 164)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(88, 32)
        Me.cmdHelp.TabIndex = 16
        Me.cmdHelp.Tag = "@HELP&"
        Me.cmdHelp.Text = "&Help"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(298, 164)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 18
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "&Close"
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(298, 13)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(88, 32)
        Me.cmdPrint.TabIndex = 17
        Me.cmdPrint.Tag = "@BGT_PRINT&"
        Me.cmdPrint.Text = "&Print"
        '
        'tvBudgetItem
        '
        Me.tvBudgetItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvBudgetItem.Location = New System.Drawing.Point(-3000, -3000)
        Me.tvBudgetItem.Name = "tvBudgetItem"
        Me.tvBudgetItem.ShowNodeToolTips = True
        Me.tvBudgetItem.Size = New System.Drawing.Size(352, 240)
        Me.tvBudgetItem.TabIndex = 23
        '
        'BudgetReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(396, 203)
        Me.Controls.Add(Me.tvBudgetItem)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpNodes)
        Me.Controls.Add(Me.cmdPrintPreview)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdPrint)
        Me.MinimumSize = New System.Drawing.Size(404, 237)
        Me.Name = "BudgetReport"
        Me.Tag = "@BUDGET_REPT"
        Me.Text = "Budget Report"
        Me.grpOptions.ResumeLayout(False)
        Me.grpOptions.PerformLayout()
        Me.grpNodes.ResumeLayout(False)
        Me.grpNodes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkIncludeHistory As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeNotes As System.Windows.Forms.CheckBox
    Friend WithEvents grpNodes As System.Windows.Forms.GroupBox
    Friend WithEvents optSelectedNodeAndDescendants As System.Windows.Forms.RadioButton
    Friend WithEvents optSelectedNode As System.Windows.Forms.RadioButton
    Friend WithEvents cmdPrintPreview As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents tvBudgetItem As Agora.Needle.NeedleTreeView
End Class
