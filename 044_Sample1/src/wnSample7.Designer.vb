Namespace Sample1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSample7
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

    Friend WithEvents lbCategory As System.Windows.Forms.Label
    Friend WithEvents txCategory As System.Windows.Forms.TextBox
    Friend WithEvents cmShowHierarchy As System.Windows.Forms.Button
    Friend WithEvents trHierarchy As System.Windows.Forms.TreeView
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbCategory = New System.Windows.Forms.Label
        Me.txCategory = New System.Windows.Forms.TextBox
        Me.cmShowHierarchy = New System.Windows.Forms.Button
        Me.trHierarchy = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'lbCategory
        '
        Me.lbCategory.Location = New System.Drawing.Point(16, 24)
        Me.lbCategory.Name = "lbCategory"
        Me.lbCategory.Size = New System.Drawing.Size(64, 16)
        Me.lbCategory.TabIndex = 0
        Me.lbCategory.Text = "Category"
        '
        'txCategory
        '
        Me.txCategory.Location = New System.Drawing.Point(88, 20)
        Me.txCategory.Name = "txCategory"
        Me.txCategory.Size = New System.Drawing.Size(64, 20)
        Me.txCategory.TabIndex = 1
        Me.txCategory.Text = "1"
        '
        'cmShowHierarchy
        '
        Me.cmShowHierarchy.Location = New System.Drawing.Point(168, 16)
        Me.cmShowHierarchy.Name = "cmShowHierarchy"
        Me.cmShowHierarchy.Size = New System.Drawing.Size(248, 32)
        Me.cmShowHierarchy.TabIndex = 2
        Me.cmShowHierarchy.Text = "Show Tree Hierarchy"
        '
        'trHierarchy
        '
        Me.trHierarchy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.trHierarchy.Location = New System.Drawing.Point(16, 56)
        Me.trHierarchy.Name = "trHierarchy"
        Me.trHierarchy.Size = New System.Drawing.Size(512, 488)
        Me.trHierarchy.TabIndex = 3
        '
        'wnSample7
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 558)
        Me.Controls.Add(Me.trHierarchy)
        Me.Controls.Add(Me.cmShowHierarchy)
        Me.Controls.Add(Me.txCategory)
        Me.Controls.Add(Me.lbCategory)
        Me.Name = "wnSample7"
        Me.Text = "Sample 7 / Tree Hierarchy"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
