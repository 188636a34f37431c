Namespace Sample1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSample5
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lvResults As System.Windows.Forms.ListView
    Friend WithEvents cmAccountCodeLookup As System.Windows.Forms.Button
    Friend WithEvents cmAccountTypes As System.Windows.Forms.Button
    Friend WithEvents cmBusinessUnits As System.Windows.Forms.Button
    Friend WithEvents cmLedgers As System.Windows.Forms.Button
    Friend WithEvents cmHierarchyLookup As System.Windows.Forms.Button
    Friend WithEvents trLookup As System.Windows.Forms.TreeView
    Friend WithEvents cmDictionary As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvResults = New System.Windows.Forms.ListView
        Me.cmAccountCodeLookup = New System.Windows.Forms.Button
        Me.cmAccountTypes = New System.Windows.Forms.Button
        Me.cmBusinessUnits = New System.Windows.Forms.Button
        Me.cmLedgers = New System.Windows.Forms.Button
        Me.cmDictionary = New System.Windows.Forms.Button
        Me.cmHierarchyLookup = New System.Windows.Forms.Button
        Me.trLookup = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'lvResults
        '
        Me.lvResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvResults.FullRowSelect = True
        Me.lvResults.Location = New System.Drawing.Point(8, 104)
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(728, 272)
        Me.lvResults.TabIndex = 20
        Me.lvResults.UseCompatibleStateImageBehavior = False
        Me.lvResults.View = System.Windows.Forms.View.Details
        '
        'cmAccountCodeLookup
        '
        Me.cmAccountCodeLookup.Location = New System.Drawing.Point(192, 16)
        Me.cmAccountCodeLookup.Name = "cmAccountCodeLookup"
        Me.cmAccountCodeLookup.Size = New System.Drawing.Size(152, 32)
        Me.cmAccountCodeLookup.TabIndex = 21
        Me.cmAccountCodeLookup.Text = "Account Code"
        '
        'cmAccountTypes
        '
        Me.cmAccountTypes.Location = New System.Drawing.Point(192, 56)
        Me.cmAccountTypes.Name = "cmAccountTypes"
        Me.cmAccountTypes.Size = New System.Drawing.Size(152, 32)
        Me.cmAccountTypes.TabIndex = 22
        Me.cmAccountTypes.Text = "Account Types"
        '
        'cmBusinessUnits
        '
        Me.cmBusinessUnits.Location = New System.Drawing.Point(16, 16)
        Me.cmBusinessUnits.Name = "cmBusinessUnits"
        Me.cmBusinessUnits.Size = New System.Drawing.Size(160, 32)
        Me.cmBusinessUnits.TabIndex = 23
        Me.cmBusinessUnits.Text = "Business Units"
        '
        'cmLedgers
        '
        Me.cmLedgers.Location = New System.Drawing.Point(16, 56)
        Me.cmLedgers.Name = "cmLedgers"
        Me.cmLedgers.Size = New System.Drawing.Size(160, 32)
        Me.cmLedgers.TabIndex = 24
        Me.cmLedgers.Text = "Ledgers"
        '
        'cmDictionary
        '
        Me.cmDictionary.Location = New System.Drawing.Point(560, 16)
        Me.cmDictionary.Name = "cmDictionary"
        Me.cmDictionary.Size = New System.Drawing.Size(160, 32)
        Me.cmDictionary.TabIndex = 25
        Me.cmDictionary.Text = "Dictionary"
        '
        'cmHierarchyLookup
        '
        Me.cmHierarchyLookup.Location = New System.Drawing.Point(350, 16)
        Me.cmHierarchyLookup.Name = "cmHierarchyLookup"
        Me.cmHierarchyLookup.Size = New System.Drawing.Size(152, 32)
        Me.cmHierarchyLookup.TabIndex = 26
        Me.cmHierarchyLookup.Text = " Hierarchy Lookup"
        '
        'trLookup
        '
        Me.trLookup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.trLookup.Location = New System.Drawing.Point(205, 104)
        Me.trLookup.Name = "trLookup"
        Me.trLookup.Size = New System.Drawing.Size(531, 272)
        Me.trLookup.TabIndex = 27
        '
        'wnSample5
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(752, 398)
        Me.Controls.Add(Me.trLookup)
        Me.Controls.Add(Me.cmHierarchyLookup)
        Me.Controls.Add(Me.cmDictionary)
        Me.Controls.Add(Me.cmLedgers)
        Me.Controls.Add(Me.cmBusinessUnits)
        Me.Controls.Add(Me.cmAccountTypes)
        Me.Controls.Add(Me.cmAccountCodeLookup)
        Me.Controls.Add(Me.lvResults)
        Me.Name = "wnSample5"
        Me.Text = "Sample5"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
