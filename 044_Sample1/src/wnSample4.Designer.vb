Namespace Sample1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSample4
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

    Friend WithEvents lvResults As ListView
    Friend WithEvents cmShowSuperFields As Button
    Friend WithEvents cmShowMandatoryFilters As Button
    Friend WithEvents cmShowSuperValues As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvResults = New System.Windows.Forms.ListView
        Me.cmShowSuperFields = New System.Windows.Forms.Button
        Me.cmShowMandatoryFilters = New System.Windows.Forms.Button
        Me.cmShowSuperValues = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvResults
        '
        Me.lvResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvResults.Location = New System.Drawing.Point(16, 160)
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(624, 272)
        Me.lvResults.TabIndex = 5
        Me.lvResults.View = System.Windows.Forms.View.Details
        '
        'cmShowSuperFields
        '
        Me.cmShowSuperFields.Location = New System.Drawing.Point(16, 8)
        Me.cmShowSuperFields.Name = "cmShowSuperFields"
        Me.cmShowSuperFields.Size = New System.Drawing.Size(264, 32)
        Me.cmShowSuperFields.TabIndex = 18
        Me.cmShowSuperFields.Text = "Show Super Fields"
        '
        'cmShowMandatoryFilters
        '
        Me.cmShowMandatoryFilters.Location = New System.Drawing.Point(16, 96)
        Me.cmShowMandatoryFilters.Name = "cmShowMandatoryFilters"
        Me.cmShowMandatoryFilters.Size = New System.Drawing.Size(264, 32)
        Me.cmShowMandatoryFilters.TabIndex = 19
        Me.cmShowMandatoryFilters.Text = "Show Mandatory Filters"
        '
        'cmShowSuperValues
        '
        Me.cmShowSuperValues.Location = New System.Drawing.Point(16, 56)
        Me.cmShowSuperValues.Name = "cmShowSuperValues"
        Me.cmShowSuperValues.Size = New System.Drawing.Size(264, 32)
        Me.cmShowSuperValues.TabIndex = 20
        Me.cmShowSuperValues.Text = "Show Super Values"
        '
        'wnSample4
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(656, 446)
        Me.Controls.Add(Me.cmShowSuperValues)
        Me.Controls.Add(Me.cmShowMandatoryFilters)
        Me.Controls.Add(Me.cmShowSuperFields)
        Me.Controls.Add(Me.lvResults)
        Me.Name = "wnSample4"
        Me.Text = "Sample4"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
