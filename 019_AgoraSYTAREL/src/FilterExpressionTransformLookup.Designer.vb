Partial Class FilterExpressionTransformLookup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then If Not (components Is Nothing) Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblExpressionCurrent As System.Windows.Forms.Label
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlExpressionSelection As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents lblExpressionRight As System.Windows.Forms.Label
    Friend WithEvents splVertical As System.Windows.Forms.Splitter
    Friend WithEvents lblExpressionLeft As System.Windows.Forms.Label
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents rtbExpressionCurrent As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbExpressionLeft As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbExpressionRight As System.Windows.Forms.RichTextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlExpressionSelection = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.lblExpressionRight = New System.Windows.Forms.Label
        Me.rtbExpressionRight = New System.Windows.Forms.RichTextBox
        Me.splVertical = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.lblExpressionLeft = New System.Windows.Forms.Label
        Me.rtbExpressionLeft = New System.Windows.Forms.RichTextBox
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblExpressionCurrent = New System.Windows.Forms.Label
        Me.rtbExpressionCurrent = New System.Windows.Forms.RichTextBox
        Me.pnlMain.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlExpressionSelection.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(488, 304)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 32)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Tag = "@CANCEL&"
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(392, 304)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(88, 32)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Tag = "@OK&"
        Me.cmdOk.Text = "&Ok"
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.Controls.Add(Me.pnlBottom)
        Me.pnlMain.Controls.Add(Me.splHorizontal)
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(584, 296)
        Me.pnlMain.TabIndex = 15
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pnlExpressionSelection)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 121)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(584, 175)
        Me.pnlBottom.TabIndex = 14
        '
        'pnlExpressionSelection
        '
        Me.pnlExpressionSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlExpressionSelection.Controls.Add(Me.pnlRight)
        Me.pnlExpressionSelection.Controls.Add(Me.splVertical)
        Me.pnlExpressionSelection.Controls.Add(Me.pnlLeft)
        Me.pnlExpressionSelection.Location = New System.Drawing.Point(8, -2)
        Me.pnlExpressionSelection.Name = "pnlExpressionSelection"
        Me.pnlExpressionSelection.Size = New System.Drawing.Size(568, 179)
        Me.pnlExpressionSelection.TabIndex = 8
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.Color.Red
        Me.pnlRight.Controls.Add(Me.lblExpressionRight)
        Me.pnlRight.Controls.Add(Me.rtbExpressionRight)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(353, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(215, 179)
        Me.pnlRight.TabIndex = 3
        '
        'lblExpressionRight
        '
        Me.lblExpressionRight.Location = New System.Drawing.Point(8, 8)
        Me.lblExpressionRight.Name = "lblExpressionRight"
        Me.lblExpressionRight.Size = New System.Drawing.Size(302, 20)
        Me.lblExpressionRight.TabIndex = 0
        Me.lblExpressionRight.Text = "Transform Right"
        Me.lblExpressionRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rtbExpressionRight
        '
        Me.rtbExpressionRight.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbExpressionRight.DetectUrls = False
        Me.rtbExpressionRight.Location = New System.Drawing.Point(8, 34)
        Me.rtbExpressionRight.Name = "rtbExpressionRight"
        Me.rtbExpressionRight.ReadOnly = True
        Me.rtbExpressionRight.Size = New System.Drawing.Size(198, 135)
        Me.rtbExpressionRight.TabIndex = 0
        Me.rtbExpressionRight.Text = ""
        Me.rtbExpressionRight.WordWrap = False
        '
        'splVertical
        '
        Me.splVertical.Enabled = False
        Me.splVertical.Location = New System.Drawing.Point(352, 0)
        Me.splVertical.Name = "splVertical"
        Me.splVertical.Size = New System.Drawing.Size(1, 179)
        Me.splVertical.TabIndex = 1
        Me.splVertical.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlLeft.Controls.Add(Me.lblExpressionLeft)
        Me.pnlLeft.Controls.Add(Me.rtbExpressionLeft)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(352, 179)
        Me.pnlLeft.TabIndex = 0
        '
        'lblExpressionLeft
        '
        Me.lblExpressionLeft.Location = New System.Drawing.Point(8, 8)
        Me.lblExpressionLeft.Name = "lblExpressionLeft"
        Me.lblExpressionLeft.Size = New System.Drawing.Size(312, 20)
        Me.lblExpressionLeft.TabIndex = 0
        Me.lblExpressionLeft.Text = "Transform Left"
        Me.lblExpressionLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rtbExpressionLeft
        '
        Me.rtbExpressionLeft.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbExpressionLeft.DetectUrls = False
        Me.rtbExpressionLeft.Location = New System.Drawing.Point(8, 32)
        Me.rtbExpressionLeft.Name = "rtbExpressionLeft"
        Me.rtbExpressionLeft.ReadOnly = True
        Me.rtbExpressionLeft.Size = New System.Drawing.Size(336, 135)
        Me.rtbExpressionLeft.TabIndex = 0
        Me.rtbExpressionLeft.Text = ""
        Me.rtbExpressionLeft.WordWrap = False
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Enabled = False
        Me.splHorizontal.Location = New System.Drawing.Point(0, 120)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(584, 1)
        Me.splHorizontal.TabIndex = 12
        Me.splHorizontal.TabStop = False
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblExpressionCurrent)
        Me.pnlTop.Controls.Add(Me.rtbExpressionCurrent)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(584, 120)
        Me.pnlTop.TabIndex = 11
        '
        'lblExpressionCurrent
        '
        Me.lblExpressionCurrent.Location = New System.Drawing.Point(8, 8)
        Me.lblExpressionCurrent.Name = "lblExpressionCurrent"
        Me.lblExpressionCurrent.Size = New System.Drawing.Size(144, 20)
        Me.lblExpressionCurrent.TabIndex = 0
        Me.lblExpressionCurrent.Tag = "@EXPR_CURRENT"
        Me.lblExpressionCurrent.Text = "Current Expression"
        Me.lblExpressionCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rtbExpressionCurrent
        '
        Me.rtbExpressionCurrent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbExpressionCurrent.DetectUrls = False
        Me.rtbExpressionCurrent.Location = New System.Drawing.Point(160, 8)
        Me.rtbExpressionCurrent.Name = "rtbExpressionCurrent"
        Me.rtbExpressionCurrent.ReadOnly = True
        Me.rtbExpressionCurrent.Size = New System.Drawing.Size(416, 104)
        Me.rtbExpressionCurrent.TabIndex = 0
        Me.rtbExpressionCurrent.Text = ""
        Me.rtbExpressionCurrent.WordWrap = False
        '
        'FilterExpressionTransformLookup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 342)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.MinimumSize = New System.Drawing.Size(592, 376)
        Me.Name = "FilterExpressionTransformLookup"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlExpressionSelection.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
