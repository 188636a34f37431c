Namespace Sample1
Partial Public Class wnSample1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmUseListGet As System.Windows.Forms.Button
    Friend WithEvents lvResults As System.Windows.Forms.ListView
    Friend WithEvents cmProductListGet As System.Windows.Forms.Button
    Friend WithEvents ilProducts As System.Windows.Forms.ImageList
    Friend WithEvents cmExecuteSummaryReport As System.Windows.Forms.Button
    Friend WithEvents cmExecuteSummaryLinkQuery As System.Windows.Forms.Button
    Friend WithEvents cmDetailReport As System.Windows.Forms.Button
    Friend WithEvents TxSQL As System.Windows.Forms.TextBox
    Friend WithEvents LbAlriVikQL As System.Windows.Forms.Label
    Friend WithEvents cmSqlExecute As System.Windows.Forms.Button
    Friend WithEvents lbPageNo As System.Windows.Forms.Label
    Friend WithEvents cmPageClose As System.Windows.Forms.Button
    Friend WithEvents cmPagePrevious As System.Windows.Forms.Button
    Friend WithEvents cmPageNext As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmUseListGet = New System.Windows.Forms.Button
        Me.lvResults = New System.Windows.Forms.ListView
        Me.cmProductListGet = New System.Windows.Forms.Button
        Me.ilProducts = New System.Windows.Forms.ImageList(Me.components)
        Me.cmExecuteSummaryReport = New System.Windows.Forms.Button
        Me.cmExecuteSummaryLinkQuery = New System.Windows.Forms.Button
        Me.cmDetailReport = New System.Windows.Forms.Button
        Me.TxSQL = New System.Windows.Forms.TextBox
        Me.LbAlriVikQL = New System.Windows.Forms.Label
        Me.cmSqlExecute = New System.Windows.Forms.Button
        Me.lbPageNo = New System.Windows.Forms.Label
        Me.cmPageClose = New System.Windows.Forms.Button
        Me.cmPagePrevious = New System.Windows.Forms.Button
        Me.cmPageNext = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmUseListGet
        '
        Me.cmUseListGet.Location = New System.Drawing.Point(24, 16)
        Me.cmUseListGet.Name = "cmUseListGet"
        Me.cmUseListGet.Size = New System.Drawing.Size(157, 32)
        Me.cmUseListGet.TabIndex = 2
        Me.cmUseListGet.Text = "Get User List"
        '
        'lvResults
        '
        Me.lvResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvResults.Location = New System.Drawing.Point(12, 365)
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(586, 224)
        Me.lvResults.TabIndex = 3
        Me.lvResults.UseCompatibleStateImageBehavior = False
        Me.lvResults.View = System.Windows.Forms.View.Details
        '
        'cmProductListGet
        '
        Me.cmProductListGet.Location = New System.Drawing.Point(24, 54)
        Me.cmProductListGet.Name = "cmProductListGet"
        Me.cmProductListGet.Size = New System.Drawing.Size(157, 32)
        Me.cmProductListGet.TabIndex = 7
        Me.cmProductListGet.Text = "Get Product List"
        '
        'ilProducts
        '
        Me.ilProducts.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ilProducts.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilProducts.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmExecuteSummaryReport
        '
        Me.cmExecuteSummaryReport.Location = New System.Drawing.Point(187, 18)
        Me.cmExecuteSummaryReport.Name = "cmExecuteSummaryReport"
        Me.cmExecuteSummaryReport.Size = New System.Drawing.Size(201, 32)
        Me.cmExecuteSummaryReport.TabIndex = 8
        Me.cmExecuteSummaryReport.Text = "Execute Summary Report Query"
        '
        'cmExecuteSummaryLinkQuery
        '
        Me.cmExecuteSummaryLinkQuery.Location = New System.Drawing.Point(394, 18)
        Me.cmExecuteSummaryLinkQuery.Name = "cmExecuteSummaryLinkQuery"
        Me.cmExecuteSummaryLinkQuery.Size = New System.Drawing.Size(190, 32)
        Me.cmExecuteSummaryLinkQuery.TabIndex = 9
        Me.cmExecuteSummaryLinkQuery.Text = "Execute Summary Link Query"
        '
        'cmDetailReport
        '
        Me.cmDetailReport.Location = New System.Drawing.Point(187, 56)
        Me.cmDetailReport.Name = "cmDetailReport"
        Me.cmDetailReport.Size = New System.Drawing.Size(201, 32)
        Me.cmDetailReport.TabIndex = 10
        Me.cmDetailReport.Text = "Execute Detail Report Query"
        '
        'TxSQL
        '
        Me.TxSQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxSQL.Location = New System.Drawing.Point(12, 119)
        Me.TxSQL.Multiline = True
        Me.TxSQL.Name = "TxSQL"
        Me.TxSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxSQL.Size = New System.Drawing.Size(464, 240)
        Me.TxSQL.TabIndex = 11
        '
        'LbAlriVikQL
        '
        Me.LbAlriVikQL.AutoSize = True
        Me.LbAlriVikQL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbAlriVikQL.Location = New System.Drawing.Point(12, 103)
        Me.LbAlriVikQL.Name = "LbAlriVikQL"
        Me.LbAlriVikQL.Size = New System.Drawing.Size(79, 13)
        Me.LbAlriVikQL.TabIndex = 12
        Me.LbAlriVikQL.Text = "Fenteno SQL"
        '
        'cmSqlExecute
        '
        Me.cmSqlExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmSqlExecute.Location = New System.Drawing.Point(483, 119)
        Me.cmSqlExecute.Name = "cmSqlExecute"
        Me.cmSqlExecute.Size = New System.Drawing.Size(115, 31)
        Me.cmSqlExecute.TabIndex = 13
        Me.cmSqlExecute.Text = "Execute SQL"
        '
        'lbPageNo
        '
        Me.lbPageNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbPageNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbPageNo.Location = New System.Drawing.Point(483, 295)
        Me.lbPageNo.Name = "lbPageNo"
        Me.lbPageNo.Size = New System.Drawing.Size(115, 23)
        Me.lbPageNo.TabIndex = 21
        Me.lbPageNo.Text = "Page"
        Me.lbPageNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmPageClose
        '
        Me.cmPageClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmPageClose.Enabled = False
        Me.cmPageClose.Location = New System.Drawing.Point(483, 247)
        Me.cmPageClose.Name = "cmPageClose"
        Me.cmPageClose.Size = New System.Drawing.Size(115, 31)
        Me.cmPageClose.TabIndex = 20
        Me.cmPageClose.Text = "Page Close"
        '
        'cmPagePrevious
        '
        Me.cmPagePrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmPagePrevious.Enabled = False
        Me.cmPagePrevious.Location = New System.Drawing.Point(483, 207)
        Me.cmPagePrevious.Name = "cmPagePrevious"
        Me.cmPagePrevious.Size = New System.Drawing.Size(115, 31)
        Me.cmPagePrevious.TabIndex = 19
        Me.cmPagePrevious.Text = "<<-- Previous Page"
        '
        'cmPageNext
        '
        Me.cmPageNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmPageNext.Enabled = False
        Me.cmPageNext.Location = New System.Drawing.Point(483, 167)
        Me.cmPageNext.Name = "cmPageNext"
        Me.cmPageNext.Size = New System.Drawing.Size(115, 31)
        Me.cmPageNext.TabIndex = 18
        Me.cmPageNext.Text = "-->> Next Page"
        '
        'wnSample1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(611, 601)
        Me.Controls.Add(Me.lbPageNo)
        Me.Controls.Add(Me.cmPageClose)
        Me.Controls.Add(Me.cmPagePrevious)
        Me.Controls.Add(Me.cmPageNext)
        Me.Controls.Add(Me.cmSqlExecute)
        Me.Controls.Add(Me.LbAlriVikQL)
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
