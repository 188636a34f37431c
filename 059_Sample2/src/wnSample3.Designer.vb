Namespace Sample2
Partial Public Class wnSample3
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
    Friend WithEvents cmShowTree As System.Windows.Forms.Button
    Friend WithEvents trSelection As System.Windows.Forms.TreeView
    Friend WithEvents lvResults As System.Windows.Forms.ListView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.trSelection = New System.Windows.Forms.TreeView
        Me.cmShowTree = New System.Windows.Forms.Button
        Me.lvResults = New System.Windows.Forms.ListView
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
        'lvResults
        '
        Me.lvResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvResults.Location = New System.Drawing.Point(16, 424)
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(512, 256)
        Me.lvResults.TabIndex = 17
        Me.lvResults.View = System.Windows.Forms.View.Details
        '
        'wnSample3
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 694)
        Me.Controls.Add(Me.lvResults)
        Me.Controls.Add(Me.cmShowTree)
        Me.Controls.Add(Me.trSelection)
        Me.Name = "wnSample3"
        Me.Text = "Sample3"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
