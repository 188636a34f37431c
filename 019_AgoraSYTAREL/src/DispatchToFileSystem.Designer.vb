Partial Class DispatchToFileSystem
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents frmDispatch As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAssistDispatchDetail As System.Windows.Forms.Button
    Friend WithEvents cboDispatchStyle As System.Windows.Forms.ComboBox
    Friend WithEvents txtDispatchDetail As System.Windows.Forms.TextBox
    Friend WithEvents lblDispatchDetail As System.Windows.Forms.Label
    Friend WithEvents lblDispatchStyle As System.Windows.Forms.Label
    Friend WithEvents tvDispatchItem As Agora.Needle.NeedleTreeView

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblInstruction = New System.Windows.Forms.Label
        Me.frmDispatch = New System.Windows.Forms.GroupBox
        Me.cmdAssistDispatchDetail = New System.Windows.Forms.Button
        Me.cboDispatchStyle = New System.Windows.Forms.ComboBox
        Me.txtDispatchDetail = New System.Windows.Forms.TextBox
        Me.lblDispatchDetail = New System.Windows.Forms.Label
        Me.lblDispatchStyle = New System.Windows.Forms.Label
        Me.tvDispatchItem = New Agora.Needle.NeedleTreeView
        Me.frmDispatch.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(176, 408)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(88, 32)
        Me.cmdOk.TabIndex = 3
        Me.cmdOk.Tag = "@OK&"
        Me.cmdOk.Text = "&Ok"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(272, 408)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 32)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Tag = "@CANCEL&"
        Me.cmdCancel.Text = "&Cancel"
        '
        'lblInstruction
        '
        Me.lblInstruction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInstruction.Location = New System.Drawing.Point(8, 7)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(328, 32)
        Me.lblInstruction.TabIndex = 0
        Me.lblInstruction.Text = "lblInstruction"
        '
        'frmDispatch
        '
        Me.frmDispatch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frmDispatch.Controls.Add(Me.cmdAssistDispatchDetail)
        Me.frmDispatch.Controls.Add(Me.cboDispatchStyle)
        Me.frmDispatch.Controls.Add(Me.txtDispatchDetail)
        Me.frmDispatch.Controls.Add(Me.lblDispatchDetail)
        Me.frmDispatch.Controls.Add(Me.lblDispatchStyle)
        Me.frmDispatch.Location = New System.Drawing.Point(8, 288)
        Me.frmDispatch.Name = "frmDispatch"
        Me.frmDispatch.Size = New System.Drawing.Size(352, 112)
        Me.frmDispatch.TabIndex = 2
        Me.frmDispatch.TabStop = False
        '
        'cmdAssistDispatchDetail
        '
        Me.cmdAssistDispatchDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistDispatchDetail.Location = New System.Drawing.Point(320, 80)
        Me.cmdAssistDispatchDetail.Name = "cmdAssistDispatchDetail"
        Me.cmdAssistDispatchDetail.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistDispatchDetail.TabIndex = 4
        Me.cmdAssistDispatchDetail.Text = "..."
        '
        'cboDispatchStyle
        '
        Me.cboDispatchStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDispatchStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDispatchStyle.Location = New System.Drawing.Point(8, 32)
        Me.cboDispatchStyle.Name = "cboDispatchStyle"
        Me.cboDispatchStyle.Size = New System.Drawing.Size(336, 21)
        Me.cboDispatchStyle.TabIndex = 1
        '
        'txtDispatchDetail
        '
        Me.txtDispatchDetail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDispatchDetail.Location = New System.Drawing.Point(8, 80)
        Me.txtDispatchDetail.Name = "txtDispatchDetail"
        Me.txtDispatchDetail.Size = New System.Drawing.Size(304, 20)
        Me.txtDispatchDetail.TabIndex = 3
        '
        'lblDispatchDetail
        '
        Me.lblDispatchDetail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDispatchDetail.Location = New System.Drawing.Point(8, 56)
        Me.lblDispatchDetail.Name = "lblDispatchDetail"
        Me.lblDispatchDetail.Size = New System.Drawing.Size(296, 20)
        Me.lblDispatchDetail.TabIndex = 2
        Me.lblDispatchDetail.Tag = "@DETAIL"
        Me.lblDispatchDetail.Text = "Detail"
        Me.lblDispatchDetail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDispatchStyle
        '
        Me.lblDispatchStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDispatchStyle.Location = New System.Drawing.Point(8, 8)
        Me.lblDispatchStyle.Name = "lblDispatchStyle"
        Me.lblDispatchStyle.Size = New System.Drawing.Size(296, 20)
        Me.lblDispatchStyle.TabIndex = 0
        Me.lblDispatchStyle.Tag = "@DISPATCH_METHD"
        Me.lblDispatchStyle.Text = "Dispatch Style"
        Me.lblDispatchStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tvDispatchItem
        '
        Me.tvDispatchItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvDispatchItem.Location = New System.Drawing.Point(8, 47)
        Me.tvDispatchItem.Name = "tvDispatchItem"
        Me.tvDispatchItem.ShowNodeToolTips = True
        Me.tvDispatchItem.Size = New System.Drawing.Size(352, 241)
        Me.tvDispatchItem.TabIndex = 1
        '
        'DispatchToFileSystem
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 446)
        Me.Controls.Add(Me.tvDispatchItem)
        Me.Controls.Add(Me.frmDispatch)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblInstruction)
        Me.MinimumSize = New System.Drawing.Size(376, 480)
        Me.Name = "DispatchToFileSystem"
        Me.frmDispatch.ResumeLayout(False)
        Me.frmDispatch.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
