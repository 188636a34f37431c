Namespace Sample1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSample3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.trSelection = New System.Windows.Forms.TreeView
        Me.cmShowTree = New System.Windows.Forms.Button
        Me.lvDetails = New System.Windows.Forms.ListView
        Me.cmShowTreeRecursive = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'trSelection
        '
        Me.trSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trSelection.ImageIndex = -1
        Me.trSelection.Location = New System.Drawing.Point(16, 56)
        Me.trSelection.Name = "trSelection"
        Me.trSelection.SelectedImageIndex = -1
        Me.trSelection.Size = New System.Drawing.Size(512, 360)
        Me.trSelection.TabIndex = 15
        '
        'cmShowTree
        '
        Me.cmShowTree.Location = New System.Drawing.Point(16, 8)
        Me.cmShowTree.Name = "cmShowTree"
        Me.cmShowTree.Size = New System.Drawing.Size(248, 32)
        Me.cmShowTree.TabIndex = 16
        Me.cmShowTree.Text = "Show Slection Tree"
        '
        'lvDetails
        '
        Me.lvDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvDetails.Location = New System.Drawing.Point(16, 424)
        Me.lvDetails.Name = "lvDetails"
        Me.lvDetails.Size = New System.Drawing.Size(512, 256)
        Me.lvDetails.TabIndex = 17
        Me.lvDetails.View = System.Windows.Forms.View.Details
        '
        'cmShowTreeRecursive
        '
        Me.cmShowTreeRecursive.Location = New System.Drawing.Point(296, 8)
        Me.cmShowTreeRecursive.Name = "cmShowTreeRecursive"
        Me.cmShowTreeRecursive.Size = New System.Drawing.Size(232, 32)
        Me.cmShowTreeRecursive.TabIndex = 18
        Me.cmShowTreeRecursive.Text = "Show Tree Recursive"
        '
        'wnSample3
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 694)
        Me.Controls.Add(Me.cmShowTreeRecursive)
        Me.Controls.Add(Me.lvDetails)
        Me.Controls.Add(Me.cmShowTree)
        Me.Controls.Add(Me.trSelection)
        Me.Name = "wnSample3"
        Me.Text = "Sample3"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmShowTree As System.Windows.Forms.Button
    Friend WithEvents trSelection As System.Windows.Forms.TreeView
    Friend WithEvents lvDetails As System.Windows.Forms.ListView
    Friend WithEvents cmShowTreeRecursive As System.Windows.Forms.Button
End Class
End Namespace
