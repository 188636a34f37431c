Imports Agora.Needle.IconManager
Partial Class FilterExpressionBuilder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdAction As System.Windows.Forms.Button
    Friend WithEvents chkIsPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents dtpFilterValue As Needle.ucDateTimePicker

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterExpressionBuilder))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdAction = New System.Windows.Forms.Button
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.chkIsPrompt = New System.Windows.Forms.CheckBox
        Me.cboExpressionStyle = New System.Windows.Forms.ComboBox
        Me.lblExpressionStyle = New System.Windows.Forms.Label
        Me.lblExpression = New System.Windows.Forms.Label
        Me.rtbExpression = New System.Windows.Forms.RichTextBox
        Me.splTop = New System.Windows.Forms.Splitter
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlFilter = New System.Windows.Forms.Panel
        Me.lblFilterValue = New System.Windows.Forms.Label
        Me.cboFilterOperator = New System.Windows.Forms.ComboBox
        Me.lblFilterStyle = New System.Windows.Forms.Label
        Me.cboFilterStyle = New System.Windows.Forms.ComboBox
        Me.lblFilterOperator = New System.Windows.Forms.Label
        Me.txtFilterValue = New System.Windows.Forms.TextBox
        Me.dtpFilterValue = New Agora.Needle.ucDateTimePicker
        Me.pnlLogical = New System.Windows.Forms.Panel
        Me.splVerticalRight = New System.Windows.Forms.Splitter
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.rtfLogicalExpressionRight = New System.Windows.Forms.RichTextBox
        Me.lblLogicalExpressionRight = New System.Windows.Forms.Label
        Me.cmdAssistLogicalExpressionRight = New System.Windows.Forms.Button
        Me.pnlMiddle = New System.Windows.Forms.Panel
        Me.lblLogicalOperator = New System.Windows.Forms.Label
        Me.cboLogicalOperator = New System.Windows.Forms.ComboBox
        Me.splVerticalLeft = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.rtfLogicalExpressionLeft = New System.Windows.Forms.RichTextBox
        Me.cmdAssistLogicalExpressionLeft = New System.Windows.Forms.Button
        Me.lblLogicalExpressionLeft = New System.Windows.Forms.Label
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.pnlLogical.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlMiddle.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(554, 216)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 32)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Tag = "@CANCEL&"
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(458, 216)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(88, 32)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Tag = "@OK&"
        Me.cmdOk.Text = "&Ok"
        '
        'cmdAction
        '
        Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
        Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAction.Location = New System.Drawing.Point(362, 216)
        Me.cmdAction.Name = "cmdAction"
        Me.cmdAction.Size = New System.Drawing.Size(88, 32)
        Me.cmdAction.TabIndex = 4
        Me.cmdAction.Text = "&Action"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.chkIsPrompt)
        Me.pnlTop.Controls.Add(Me.cboExpressionStyle)
        Me.pnlTop.Controls.Add(Me.lblExpressionStyle)
        Me.pnlTop.Controls.Add(Me.lblExpression)
        Me.pnlTop.Controls.Add(Me.rtbExpression)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(650, 112)
        Me.pnlTop.TabIndex = 0
        '
        'chkIsPrompt
        '
        Me.chkIsPrompt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkIsPrompt.AutoSize = True
        Me.chkIsPrompt.Location = New System.Drawing.Point(363, 92)
        Me.chkIsPrompt.Name = "chkIsPrompt"
        Me.chkIsPrompt.Size = New System.Drawing.Size(59, 17)
        Me.chkIsPrompt.TabIndex = 23
        Me.chkIsPrompt.Tag = "@BGT_PROMPT"
        Me.chkIsPrompt.Text = "Prompt"
        Me.chkIsPrompt.UseVisualStyleBackColor = True
        '
        'cboExpressionStyle
        '
        Me.cboExpressionStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboExpressionStyle.Location = New System.Drawing.Point(160, 90)
        Me.cboExpressionStyle.Name = "cboExpressionStyle"
        Me.cboExpressionStyle.Size = New System.Drawing.Size(176, 21)
        Me.cboExpressionStyle.TabIndex = 2
        '
        'lblExpressionStyle
        '
        Me.lblExpressionStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblExpressionStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpressionStyle.Location = New System.Drawing.Point(8, 90)
        Me.lblExpressionStyle.Name = "lblExpressionStyle"
        Me.lblExpressionStyle.Size = New System.Drawing.Size(144, 20)
        Me.lblExpressionStyle.TabIndex = 22
        Me.lblExpressionStyle.Tag = "@STYLE"
        Me.lblExpressionStyle.Text = "Style"
        Me.lblExpressionStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblExpression
        '
        Me.lblExpression.Location = New System.Drawing.Point(8, 8)
        Me.lblExpression.Name = "lblExpression"
        Me.lblExpression.Size = New System.Drawing.Size(144, 20)
        Me.lblExpression.TabIndex = 0
        Me.lblExpression.Tag = "@SQL_EXPR"
        Me.lblExpression.Text = "Expression"
        Me.lblExpression.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rtbExpression
        '
        Me.rtbExpression.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtbExpression.DetectUrls = False
        Me.rtbExpression.Location = New System.Drawing.Point(160, 8)
        Me.rtbExpression.Name = "rtbExpression"
        Me.rtbExpression.ReadOnly = True
        Me.rtbExpression.Size = New System.Drawing.Size(482, 76)
        Me.rtbExpression.TabIndex = 1
        Me.rtbExpression.Text = ""
        Me.rtbExpression.WordWrap = False
        '
        'splTop
        '
        Me.splTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.splTop.Enabled = False
        Me.splTop.Location = New System.Drawing.Point(0, 112)
        Me.splTop.Name = "splTop"
        Me.splTop.Size = New System.Drawing.Size(650, 1)
        Me.splTop.TabIndex = 22
        Me.splTop.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pnlFilter)
        Me.pnlBottom.Controls.Add(Me.pnlLogical)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 113)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(650, 142)
        Me.pnlBottom.TabIndex = 2
        '
        'pnlFilter
        '
        Me.pnlFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFilter.Controls.Add(Me.lblFilterValue)
        Me.pnlFilter.Controls.Add(Me.cboFilterOperator)
        Me.pnlFilter.Controls.Add(Me.lblFilterStyle)
        Me.pnlFilter.Controls.Add(Me.cboFilterStyle)
        Me.pnlFilter.Controls.Add(Me.lblFilterOperator)
        Me.pnlFilter.Controls.Add(Me.dtpFilterValue)
        Me.pnlFilter.Controls.Add(Me.txtFilterValue)
        Me.pnlFilter.Location = New System.Drawing.Point(8, 8)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(634, 48)
        Me.pnlFilter.TabIndex = 3
        '
        'lblFilterValue
        '
        Me.lblFilterValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFilterValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilterValue.Location = New System.Drawing.Point(418, 0)
        Me.lblFilterValue.Name = "lblFilterValue"
        Me.lblFilterValue.Size = New System.Drawing.Size(208, 20)
        Me.lblFilterValue.TabIndex = 0
        Me.lblFilterValue.Tag = "@VALUE"
        Me.lblFilterValue.Text = "Value"
        Me.lblFilterValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboFilterOperator
        '
        Me.cboFilterOperator.Location = New System.Drawing.Point(216, 24)
        Me.cboFilterOperator.Name = "cboFilterOperator"
        Me.cboFilterOperator.Size = New System.Drawing.Size(196, 21)
        Me.cboFilterOperator.TabIndex = 2
        '
        'lblFilterStyle
        '
        Me.lblFilterStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilterStyle.Location = New System.Drawing.Point(0, 0)
        Me.lblFilterStyle.Name = "lblFilterStyle"
        Me.lblFilterStyle.Size = New System.Drawing.Size(200, 20)
        Me.lblFilterStyle.TabIndex = 0
        Me.lblFilterStyle.Tag = "@TYPE"
        Me.lblFilterStyle.Text = "Type"
        Me.lblFilterStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboFilterStyle
        '
        Me.cboFilterStyle.Location = New System.Drawing.Point(0, 24)
        Me.cboFilterStyle.Name = "cboFilterStyle"
        Me.cboFilterStyle.Size = New System.Drawing.Size(208, 21)
        Me.cboFilterStyle.TabIndex = 1
        '
        'lblFilterOperator
        '
        Me.lblFilterOperator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilterOperator.Location = New System.Drawing.Point(216, 0)
        Me.lblFilterOperator.Name = "lblFilterOperator"
        Me.lblFilterOperator.Size = New System.Drawing.Size(128, 20)
        Me.lblFilterOperator.TabIndex = 0
        Me.lblFilterOperator.Tag = "@BGT_OPERATOR"
        Me.lblFilterOperator.Text = "Operator"
        Me.lblFilterOperator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFilterValue
        '
        Me.txtFilterValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilterValue.Location = New System.Drawing.Point(418, 24)
        Me.txtFilterValue.Name = "txtFilterValue"
        Me.txtFilterValue.Size = New System.Drawing.Size(216, 20)
        Me.txtFilterValue.TabIndex = 3
        '
        'dtpFilterValue
        '
        Me.dtpFilterValue.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.dtpFilterValue.Location = New System.Drawing.Point(418, 24)
        Me.dtpFilterValue.MinimumSize = New System.Drawing.Size(80, 21)
        Me.dtpFilterValue.Name = "dtpFilterValue"
        Me.dtpFilterValue.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
        Me.dtpFilterValue.ShowTime = True
        Me.dtpFilterValue.Size = New System.Drawing.Size(215, 21)
        Me.dtpFilterValue.TabIndex = 25
        Me.dtpFilterValue.TextBoxPad = 7
        Me.dtpFilterValue.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
        '
        'pnlLogical
        '
        Me.pnlLogical.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLogical.Controls.Add(Me.splVerticalRight)
        Me.pnlLogical.Controls.Add(Me.pnlRight)
        Me.pnlLogical.Controls.Add(Me.pnlMiddle)
        Me.pnlLogical.Controls.Add(Me.splVerticalLeft)
        Me.pnlLogical.Controls.Add(Me.pnlLeft)
        Me.pnlLogical.Location = New System.Drawing.Point(8, 8)
        Me.pnlLogical.Name = "pnlLogical"
        Me.pnlLogical.Size = New System.Drawing.Size(634, 89)
        Me.pnlLogical.TabIndex = 20
        '
        'splVerticalRight
        '
        Me.splVerticalRight.Enabled = False
        Me.splVerticalRight.Location = New System.Drawing.Point(412, 0)
        Me.splVerticalRight.Name = "splVerticalRight"
        Me.splVerticalRight.Size = New System.Drawing.Size(1, 89)
        Me.splVerticalRight.TabIndex = 19
        Me.splVerticalRight.TabStop = False
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.rtfLogicalExpressionRight)
        Me.pnlRight.Controls.Add(Me.lblLogicalExpressionRight)
        Me.pnlRight.Controls.Add(Me.cmdAssistLogicalExpressionRight)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(412, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(222, 89)
        Me.pnlRight.TabIndex = 3
        '
        'rtfLogicalExpressionRight
        '
        Me.rtfLogicalExpressionRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfLogicalExpressionRight.DetectUrls = False
        Me.rtfLogicalExpressionRight.Location = New System.Drawing.Point(7, 24)
        Me.rtfLogicalExpressionRight.Name = "rtfLogicalExpressionRight"
        Me.rtfLogicalExpressionRight.ReadOnly = True
        Me.rtfLogicalExpressionRight.Size = New System.Drawing.Size(214, 65)
        Me.rtfLogicalExpressionRight.TabIndex = 1
        Me.rtfLogicalExpressionRight.Text = ""
        Me.rtfLogicalExpressionRight.WordWrap = False
        '
        'lblLogicalExpressionRight
        '
        Me.lblLogicalExpressionRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLogicalExpressionRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogicalExpressionRight.Location = New System.Drawing.Point(7, 0)
        Me.lblLogicalExpressionRight.Name = "lblLogicalExpressionRight"
        Me.lblLogicalExpressionRight.Size = New System.Drawing.Size(181, 20)
        Me.lblLogicalExpressionRight.TabIndex = 0
        Me.lblLogicalExpressionRight.Tag = "@SQL_EXPR"
        Me.lblLogicalExpressionRight.Text = "Expression"
        Me.lblLogicalExpressionRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssistLogicalExpressionRight
        '
        Me.cmdAssistLogicalExpressionRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistLogicalExpressionRight.Location = New System.Drawing.Point(199, 0)
        Me.cmdAssistLogicalExpressionRight.Name = "cmdAssistLogicalExpressionRight"
        Me.cmdAssistLogicalExpressionRight.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistLogicalExpressionRight.TabIndex = 2
        Me.cmdAssistLogicalExpressionRight.Text = "..."
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.Add(Me.lblLogicalOperator)
        Me.pnlMiddle.Controls.Add(Me.cboLogicalOperator)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMiddle.Location = New System.Drawing.Point(153, 0)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Size = New System.Drawing.Size(259, 89)
        Me.pnlMiddle.TabIndex = 2
        '
        'lblLogicalOperator
        '
        Me.lblLogicalOperator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogicalOperator.Location = New System.Drawing.Point(0, 0)
        Me.lblLogicalOperator.Name = "lblLogicalOperator"
        Me.lblLogicalOperator.Size = New System.Drawing.Size(152, 20)
        Me.lblLogicalOperator.TabIndex = 0
        Me.lblLogicalOperator.Tag = "@BGT_OPERATOR"
        Me.lblLogicalOperator.Text = "Operator"
        Me.lblLogicalOperator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboLogicalOperator
        '
        Me.cboLogicalOperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLogicalOperator.Location = New System.Drawing.Point(0, 24)
        Me.cboLogicalOperator.Name = "cboLogicalOperator"
        Me.cboLogicalOperator.Size = New System.Drawing.Size(260, 21)
        Me.cboLogicalOperator.TabIndex = 1
        '
        'splVerticalLeft
        '
        Me.splVerticalLeft.Enabled = False
        Me.splVerticalLeft.Location = New System.Drawing.Point(152, 0)
        Me.splVerticalLeft.Name = "splVerticalLeft"
        Me.splVerticalLeft.Size = New System.Drawing.Size(1, 89)
        Me.splVerticalLeft.TabIndex = 14
        Me.splVerticalLeft.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.rtfLogicalExpressionLeft)
        Me.pnlLeft.Controls.Add(Me.cmdAssistLogicalExpressionLeft)
        Me.pnlLeft.Controls.Add(Me.lblLogicalExpressionLeft)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(152, 89)
        Me.pnlLeft.TabIndex = 1
        '
        'rtfLogicalExpressionLeft
        '
        Me.rtfLogicalExpressionLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfLogicalExpressionLeft.DetectUrls = False
        Me.rtfLogicalExpressionLeft.Location = New System.Drawing.Point(0, 24)
        Me.rtfLogicalExpressionLeft.Name = "rtfLogicalExpressionLeft"
        Me.rtfLogicalExpressionLeft.ReadOnly = True
        Me.rtfLogicalExpressionLeft.Size = New System.Drawing.Size(144, 65)
        Me.rtfLogicalExpressionLeft.TabIndex = 1
        Me.rtfLogicalExpressionLeft.Text = ""
        Me.rtfLogicalExpressionLeft.WordWrap = False
        '
        'cmdAssistLogicalExpressionLeft
        '
        Me.cmdAssistLogicalExpressionLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistLogicalExpressionLeft.Location = New System.Drawing.Point(120, 0)
        Me.cmdAssistLogicalExpressionLeft.Name = "cmdAssistLogicalExpressionLeft"
        Me.cmdAssistLogicalExpressionLeft.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistLogicalExpressionLeft.TabIndex = 2
        Me.cmdAssistLogicalExpressionLeft.Text = "..."
        '
        'lblLogicalExpressionLeft
        '
        Me.lblLogicalExpressionLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogicalExpressionLeft.Location = New System.Drawing.Point(0, 0)
        Me.lblLogicalExpressionLeft.Name = "lblLogicalExpressionLeft"
        Me.lblLogicalExpressionLeft.Size = New System.Drawing.Size(144, 20)
        Me.lblLogicalExpressionLeft.TabIndex = 0
        Me.lblLogicalExpressionLeft.Tag = "@SQL_EXPR"
        Me.lblLogicalExpressionLeft.Text = "Expression"
        Me.lblLogicalExpressionLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FilterExpressionBuilder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(650, 255)
        Me.Controls.Add(Me.cmdAction)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.splTop)
        Me.Controls.Add(Me.pnlTop)
        Me.MinimumSize = New System.Drawing.Size(658, 289)
        Me.Name = "FilterExpressionBuilder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Expression Builder"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.pnlLogical.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlMiddle.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents cboExpressionStyle As System.Windows.Forms.ComboBox
    Friend WithEvents lblExpressionStyle As System.Windows.Forms.Label
    Friend WithEvents lblExpression As System.Windows.Forms.Label
    Friend WithEvents rtbExpression As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlLogical As System.Windows.Forms.Panel
    Friend WithEvents pnlFilter As System.Windows.Forms.Panel
    Friend WithEvents lblFilterValue As System.Windows.Forms.Label
    Friend WithEvents lblFilterOperator As System.Windows.Forms.Label
    Friend WithEvents cboFilterOperator As System.Windows.Forms.ComboBox
    Friend WithEvents lblFilterStyle As System.Windows.Forms.Label
    Friend WithEvents cboFilterStyle As System.Windows.Forms.ComboBox
    Friend WithEvents txtFilterValue As System.Windows.Forms.TextBox
    Friend WithEvents splTop As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents cmdAssistLogicalExpressionLeft As System.Windows.Forms.Button
    Friend WithEvents lblLogicalExpressionLeft As System.Windows.Forms.Label
    Friend WithEvents splVerticalLeft As System.Windows.Forms.Splitter
    Friend WithEvents splVerticalRight As System.Windows.Forms.Splitter
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents lblLogicalOperator As System.Windows.Forms.Label
    Friend WithEvents cboLogicalOperator As System.Windows.Forms.ComboBox
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents lblLogicalExpressionRight As System.Windows.Forms.Label
    Friend WithEvents cmdAssistLogicalExpressionRight As System.Windows.Forms.Button
    Friend WithEvents rtfLogicalExpressionLeft As System.Windows.Forms.RichTextBox
    Friend WithEvents rtfLogicalExpressionRight As System.Windows.Forms.RichTextBox
End Class
