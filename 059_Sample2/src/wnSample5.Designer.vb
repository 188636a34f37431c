Namespace Sample2
Partial Public Class wnSample5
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
    Friend WithEvents lvResults As System.Windows.Forms.ListView
    Friend WithEvents cmAccountCodeLookup As System.Windows.Forms.Button
    Friend WithEvents cmAccountTypes As System.Windows.Forms.Button
    Friend WithEvents cmBusinessUnits As System.Windows.Forms.Button
    Friend WithEvents cmLedgers As System.Windows.Forms.Button
    Friend WithEvents cmAccountPeriod As System.Windows.Forms.Button
    Friend WithEvents cmTransactionDate As System.Windows.Forms.Button
    Friend WithEvents cmHierarchyLookup As System.Windows.Forms.Button
    Friend WithEvents trSelection As System.Windows.Forms.TreeView
    Friend WithEvents cmCommonUI As System.Windows.Forms.Button
    Friend WithEvents cmDictionary As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvResults = New System.Windows.Forms.ListView
        Me.cmAccountCodeLookup = New System.Windows.Forms.Button
        Me.cmAccountTypes = New System.Windows.Forms.Button
        Me.cmBusinessUnits = New System.Windows.Forms.Button
        Me.cmLedgers = New System.Windows.Forms.Button
        Me.cmDictionary = New System.Windows.Forms.Button
        Me.cmAccountPeriod = New System.Windows.Forms.Button
        Me.cmTransactionDate = New System.Windows.Forms.Button
        Me.cmHierarchyLookup = New System.Windows.Forms.Button
        Me.trSelection = New System.Windows.Forms.TreeView
        Me.cmCommonUI = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvResults
        '
        Me.lvResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvResults.FullRowSelect = True
        Me.lvResults.Location = New System.Drawing.Point(8, 104)
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(760, 264)
        Me.lvResults.TabIndex = 20
        Me.lvResults.UseCompatibleStateImageBehavior = False
        Me.lvResults.View = System.Windows.Forms.View.Details
        '
        'cmAccountCodeLookup
        '
        Me.cmAccountCodeLookup.Location = New System.Drawing.Point(156, 16)
        Me.cmAccountCodeLookup.Name = "cmAccountCodeLookup"
        Me.cmAccountCodeLookup.Size = New System.Drawing.Size(115, 32)
        Me.cmAccountCodeLookup.TabIndex = 21
        Me.cmAccountCodeLookup.Text = "Account Code"
        '
        'cmAccountTypes
        '
        Me.cmAccountTypes.Location = New System.Drawing.Point(156, 56)
        Me.cmAccountTypes.Name = "cmAccountTypes"
        Me.cmAccountTypes.Size = New System.Drawing.Size(115, 32)
        Me.cmAccountTypes.TabIndex = 22
        Me.cmAccountTypes.Text = "Account Types"
        '
        'cmBusinessUnits
        '
        Me.cmBusinessUnits.Location = New System.Drawing.Point(16, 16)
        Me.cmBusinessUnits.Name = "cmBusinessUnits"
        Me.cmBusinessUnits.Size = New System.Drawing.Size(134, 32)
        Me.cmBusinessUnits.TabIndex = 23
        Me.cmBusinessUnits.Text = "Business Units"
        '
        'cmLedgers
        '
        Me.cmLedgers.Location = New System.Drawing.Point(16, 56)
        Me.cmLedgers.Name = "cmLedgers"
        Me.cmLedgers.Size = New System.Drawing.Size(134, 32)
        Me.cmLedgers.TabIndex = 24
        Me.cmLedgers.Text = "Ledgers"
        '
        'cmDictionary
        '
        Me.cmDictionary.Location = New System.Drawing.Point(552, 54)
        Me.cmDictionary.Name = "cmDictionary"
        Me.cmDictionary.Size = New System.Drawing.Size(133, 32)
        Me.cmDictionary.TabIndex = 26
        Me.cmDictionary.Text = "Dictionary"
        '
        'cmAccountPeriod
        '
        Me.cmAccountPeriod.Location = New System.Drawing.Point(277, 16)
        Me.cmAccountPeriod.Name = "cmAccountPeriod"
        Me.cmAccountPeriod.Size = New System.Drawing.Size(126, 32)
        Me.cmAccountPeriod.TabIndex = 27
        Me.cmAccountPeriod.Text = "Accounting Period"
        '
        'cmTransactionDate
        '
        Me.cmTransactionDate.Location = New System.Drawing.Point(277, 54)
        Me.cmTransactionDate.Name = "cmTransactionDate"
        Me.cmTransactionDate.Size = New System.Drawing.Size(126, 32)
        Me.cmTransactionDate.TabIndex = 28
        Me.cmTransactionDate.Text = "Transaction Date"
        '
        'cmHierarchyLookup
        '
        Me.cmHierarchyLookup.Location = New System.Drawing.Point(409, 54)
        Me.cmHierarchyLookup.Name = "cmHierarchyLookup"
        Me.cmHierarchyLookup.Size = New System.Drawing.Size(137, 32)
        Me.cmHierarchyLookup.TabIndex = 29
        Me.cmHierarchyLookup.Text = "Hierarchy Lookup"
        '
        'trSelection
        '
        Me.trSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trSelection.Location = New System.Drawing.Point(79, 104)
        Me.trSelection.Name = "trSelection"
        Me.trSelection.Size = New System.Drawing.Size(689, 264)
        Me.trSelection.TabIndex = 30
        '
        'cmCommonUI
        '
        Me.cmCommonUI.Location = New System.Drawing.Point(409, 16)
        Me.cmCommonUI.Name = "cmCommonUI"
        Me.cmCommonUI.Size = New System.Drawing.Size(137, 32)
        Me.cmCommonUI.TabIndex = 31
        Me.cmCommonUI.Text = "Common UI"
        '
        'wnSample5
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 390)
        Me.Controls.Add(Me.cmCommonUI)
        Me.Controls.Add(Me.trSelection)
        Me.Controls.Add(Me.cmHierarchyLookup)
        Me.Controls.Add(Me.cmTransactionDate)
        Me.Controls.Add(Me.cmAccountPeriod)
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
