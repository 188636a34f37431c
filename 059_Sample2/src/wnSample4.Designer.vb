Option Explicit On 
Option Strict On


Namespace Sample2
Partial Class wnSample4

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
    Friend WithEvents lvResults As System.Windows.Forms.ListView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvResults = New System.Windows.Forms.ListView
        Me.cmShowSuperFields = New System.Windows.Forms.Button
        Me.cmShowMandatoryFilters = New System.Windows.Forms.Button
        Me.cmShowSuperValues = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvResults
        '
        Me.lvResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvResults.Location = New System.Drawing.Point(16, 136)
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(632, 360)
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
        Me.cmShowMandatoryFilters.Location = New System.Drawing.Point(16, 88)
        Me.cmShowMandatoryFilters.Name = "cmShowMandatoryFilters"
        Me.cmShowMandatoryFilters.Size = New System.Drawing.Size(264, 32)
        Me.cmShowMandatoryFilters.TabIndex = 19
        Me.cmShowMandatoryFilters.Text = "Show Mandatory Filters"
        '
        'cmShowSuperValues
        '
        Me.cmShowSuperValues.Location = New System.Drawing.Point(16, 48)
        Me.cmShowSuperValues.Name = "cmShowSuperValues"
        Me.cmShowSuperValues.Size = New System.Drawing.Size(264, 32)
        Me.cmShowSuperValues.TabIndex = 21
        Me.cmShowSuperValues.Text = "Show Super Values"
        '
        'wnSample4
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(664, 510)
        Me.Controls.Add(Me.cmShowSuperValues)
        Me.Controls.Add(Me.cmShowMandatoryFilters)
        Me.Controls.Add(Me.cmShowSuperFields)
        Me.Controls.Add(Me.lvResults)
        Me.Name = "wnSample4"
        Me.Text = "Sample4"
        Me.ResumeLayout(False)

    End Sub
  Friend WithEvents cmShowSuperFields As System.Windows.Forms.Button
  Friend WithEvents cmShowMandatoryFilters As System.Windows.Forms.Button
  Friend WithEvents cmShowSuperValues As System.Windows.Forms.Button

End Class
End Namespace
