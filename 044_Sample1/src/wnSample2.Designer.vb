Namespace Sample1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSample2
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

    Friend WithEvents cmShowTables As System.Windows.Forms.Button
    Friend WithEvents trTables As System.Windows.Forms.TreeView
    Friend WithEvents cmTableDetailsGet As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmShowTables = New System.Windows.Forms.Button
        Me.trTables = New System.Windows.Forms.TreeView
        Me.cmTableDetailsGet = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmShowTables
        '
        Me.cmShowTables.Location = New System.Drawing.Point(16, 16)
        Me.cmShowTables.Name = "cmShowTables"
        Me.cmShowTables.Size = New System.Drawing.Size(248, 32)
        Me.cmShowTables.TabIndex = 0
        Me.cmShowTables.Text = "Show Tables"
        '
        'cmTableDetailsGet
        '
        Me.cmTableDetailsGet.Location = New System.Drawing.Point(16, 56)
        Me.cmTableDetailsGet.Name = "cmTableDetailsGet"
        Me.cmTableDetailsGet.Size = New System.Drawing.Size(248, 32)
        Me.cmTableDetailsGet.TabIndex = 1
        Me.cmTableDetailsGet.Text = "Get Full Table Details"
        '
        'trTables
        '
        Me.trTables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.trTables.Location = New System.Drawing.Point(16, 96)
        Me.trTables.Name = "trTables"
        Me.trTables.Size = New System.Drawing.Size(512, 448)
        Me.trTables.TabIndex = 2
        '
        'wnSample2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 558)
        Me.Controls.Add(Me.cmTableDetailsGet)
        Me.Controls.Add(Me.trTables)
        Me.Controls.Add(Me.cmShowTables)
        Me.Name = "wnSample2"
        Me.Text = "Sample 2 / Tables"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
