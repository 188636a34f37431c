Namespace Sample2
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSample1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmUseListGet As System.Windows.Forms.Button
    Friend WithEvents lvResults As System.Windows.Forms.ListView
    Friend WithEvents cmProductListGet As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmExecuteSummaryReport As System.Windows.Forms.Button
    Friend WithEvents cmExecuteSummaryLinkQuery As System.Windows.Forms.Button
    Friend WithEvents cmDetailReport As System.Windows.Forms.Button
    Friend WithEvents TxSQL As System.Windows.Forms.TextBox
    Friend WithEvents LbSQL As System.Windows.Forms.Label
    Friend WithEvents cmExecuteSQL As System.Windows.Forms.Button
    Friend WithEvents cmPageNext As System.Windows.Forms.Button
    Friend WithEvents cmPagePrevious As System.Windows.Forms.Button
    Friend WithEvents cmPageClose As System.Windows.Forms.Button
    Friend WithEvents cmdEditQuery As System.Windows.Forms.Button
    Friend WithEvents lbPageNo As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmUseListGet = New System.Windows.Forms.Button
        Me.lvResults = New System.Windows.Forms.ListView
        Me.cmProductListGet = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmExecuteSummaryReport = New System.Windows.Forms.Button
        Me.cmExecuteSummaryLinkQuery = New System.Windows.Forms.Button
        Me.cmDetailReport = New System.Windows.Forms.Button
        Me.TxSQL = New System.Windows.Forms.TextBox
        Me.LbSQL = New System.Windows.Forms.Label
        Me.cmExecuteSQL = New System.Windows.Forms.Button
        Me.cmPageNext = New System.Windows.Forms.Button
        Me.cmPagePrevious = New System.Windows.Forms.Button
        Me.cmPageClose = New System.Windows.Forms.Button
        Me.lbPageNo = New System.Windows.Forms.Label
        Me.cmdEditQuery = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmUseListGet
        '
        Me.cmUseListGet.Location = New System.Drawing.Point(12, 12)
        Me.cmUseListGet.Name = "cmUseListGet"
        Me.cmUseListGet.Size = New System.Drawing.Size(264, 32)
        Me.cmUseListGet.TabIndex = 2
        Me.cmUseListGet.Text = "Get User List"
        '
        'lvResults
        '
        Me.lvResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvResults.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvResults.Location = New System.Drawing.Point(12, 400)
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(615, 204)
        Me.lvResults.TabIndex = 3
        Me.lvResults.UseCompatibleStateImageBehavior = False
        Me.lvResults.View = System.Windows.Forms.View.Details
        '
        'cmProductListGet
        '
        Me.cmProductListGet.Location = New System.Drawing.Point(12, 50)
        Me.cmProductListGet.Name = "cmProductListGet"
        Me.cmProductListGet.Size = New System.Drawing.Size(264, 32)
        Me.cmProductListGet.TabIndex = 7
        Me.cmProductListGet.Text = "Get Product List"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmExecuteSummaryReport
        '
        Me.cmExecuteSummaryReport.Location = New System.Drawing.Point(293, 12)
        Me.cmExecuteSummaryReport.Name = "cmExecuteSummaryReport"
        Me.cmExecuteSummaryReport.Size = New System.Drawing.Size(264, 32)
        Me.cmExecuteSummaryReport.TabIndex = 8
        Me.cmExecuteSummaryReport.Text = "Execute Summary Report Query"
        '
        'cmExecuteSummaryLinkQuery
        '
        Me.cmExecuteSummaryLinkQuery.Location = New System.Drawing.Point(293, 90)
        Me.cmExecuteSummaryLinkQuery.Name = "cmExecuteSummaryLinkQuery"
        Me.cmExecuteSummaryLinkQuery.Size = New System.Drawing.Size(264, 32)
        Me.cmExecuteSummaryLinkQuery.TabIndex = 9
        Me.cmExecuteSummaryLinkQuery.Text = "Execute Summary Link Query"
        '
        'cmDetailReport
        '
        Me.cmDetailReport.Location = New System.Drawing.Point(293, 52)
        Me.cmDetailReport.Name = "cmDetailReport"
        Me.cmDetailReport.Size = New System.Drawing.Size(264, 32)
        Me.cmDetailReport.TabIndex = 10
        Me.cmDetailReport.Text = "Execute Detail Report Query"
        '
        'TxSQL
        '
        Me.TxSQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxSQL.Location = New System.Drawing.Point(12, 144)
        Me.TxSQL.Multiline = True
        Me.TxSQL.Name = "TxSQL"
        Me.TxSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxSQL.Size = New System.Drawing.Size(485, 240)
        Me.TxSQL.TabIndex = 11
        '
        'LbSQL
        '
        Me.LbSQL.AutoSize = True
        Me.LbSQL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbSQL.Location = New System.Drawing.Point(12, 128)
        Me.LbSQL.Name = "LbSQL"
        Me.LbSQL.Size = New System.Drawing.Size(79, 13)
        Me.LbSQL.TabIndex = 12
        Me.LbSQL.Text = "Fenteno SQL"
        '
        'cmExecuteSQL
        '
        Me.cmExecuteSQL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmExecuteSQL.Location = New System.Drawing.Point(515, 182)
        Me.cmExecuteSQL.Name = "cmExecuteSQL"
        Me.cmExecuteSQL.Size = New System.Drawing.Size(120, 32)
        Me.cmExecuteSQL.TabIndex = 13
        Me.cmExecuteSQL.Text = "Execute SQL"
        '
        'cmPageNext
        '
        Me.cmPageNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmPageNext.Enabled = False
        Me.cmPageNext.Location = New System.Drawing.Point(515, 220)
        Me.cmPageNext.Name = "cmPageNext"
        Me.cmPageNext.Size = New System.Drawing.Size(120, 32)
        Me.cmPageNext.TabIndex = 14
        Me.cmPageNext.Text = "-->> Next Page"
        '
        'cmPagePrevious
        '
        Me.cmPagePrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmPagePrevious.Enabled = False
        Me.cmPagePrevious.Location = New System.Drawing.Point(515, 258)
        Me.cmPagePrevious.Name = "cmPagePrevious"
        Me.cmPagePrevious.Size = New System.Drawing.Size(120, 32)
        Me.cmPagePrevious.TabIndex = 15
        Me.cmPagePrevious.Text = "<<-- Previous Page"
        '
        'cmPageClose
        '
        Me.cmPageClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmPageClose.Enabled = False
        Me.cmPageClose.Location = New System.Drawing.Point(515, 296)
        Me.cmPageClose.Name = "cmPageClose"
        Me.cmPageClose.Size = New System.Drawing.Size(120, 32)
        Me.cmPageClose.TabIndex = 16
        Me.cmPageClose.Text = "Page Close"
        '
        'lbPageNo
        '
        Me.lbPageNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbPageNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbPageNo.Location = New System.Drawing.Point(515, 360)
        Me.lbPageNo.Name = "lbPageNo"
        Me.lbPageNo.Size = New System.Drawing.Size(120, 24)
        Me.lbPageNo.TabIndex = 17
        Me.lbPageNo.Text = "Page"
        Me.lbPageNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdEditQuery
        '
        Me.cmdEditQuery.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditQuery.Location = New System.Drawing.Point(515, 144)
        Me.cmdEditQuery.Name = "cmdEditQuery"
        Me.cmdEditQuery.Size = New System.Drawing.Size(120, 32)
        Me.cmdEditQuery.TabIndex = 13
        Me.cmdEditQuery.Text = "Edit Query..."
        '
        'wnSample1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(647, 616)
        Me.Controls.Add(Me.lbPageNo)
        Me.Controls.Add(Me.cmPageClose)
        Me.Controls.Add(Me.cmPagePrevious)
        Me.Controls.Add(Me.cmPageNext)
        Me.Controls.Add(Me.cmdEditQuery)
        Me.Controls.Add(Me.cmExecuteSQL)
        Me.Controls.Add(Me.LbSQL)
        Me.Controls.Add(Me.TxSQL)
        Me.Controls.Add(Me.cmDetailReport)
        Me.Controls.Add(Me.cmExecuteSummaryLinkQuery)
        Me.Controls.Add(Me.cmExecuteSummaryReport)
        Me.Controls.Add(Me.cmProductListGet)
        Me.Controls.Add(Me.lvResults)
        Me.Controls.Add(Me.cmUseListGet)
        Me.Name = "wnSample1"
        Me.Text = "Sample 1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
