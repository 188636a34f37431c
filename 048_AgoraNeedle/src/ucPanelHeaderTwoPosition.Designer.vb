<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPanelHeaderTwoPosition
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblHeader As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents lblHeaderRight As System.Windows.Forms.Label
    Public WithEvents lblHeaderLeft As System.Windows.Forms.Label
    Public WithEvents pnlMain As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHeaderLeft = New System.Windows.Forms.Label
        Me.lblHeaderRight = New System.Windows.Forms.Label
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.lblHeaderBar = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblHeaderLeft
        '
        Me.lblHeaderLeft.AutoSize = True
        Me.lblHeaderLeft.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblHeaderLeft.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblHeaderLeft.Location = New System.Drawing.Point(8, 8)
        Me.lblHeaderLeft.Name = "lblHeaderLeft"
        Me.lblHeaderLeft.Size = New System.Drawing.Size(34, 13)
        Me.lblHeaderLeft.TabIndex = 1
        Me.lblHeaderLeft.Text = "         "
        '
        'lblHeaderRight
        '
        Me.lblHeaderRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeaderRight.AutoSize = True
        Me.lblHeaderRight.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblHeaderRight.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblHeaderRight.Location = New System.Drawing.Point(240, 8)
        Me.lblHeaderRight.Name = "lblHeaderRight"
        Me.lblHeaderRight.Size = New System.Drawing.Size(34, 13)
        Me.lblHeaderRight.TabIndex = 2
        Me.lblHeaderRight.Text = "         "
        Me.lblHeaderRight.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.Location = New System.Drawing.Point(0, 32)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(280, 56)
        Me.pnlMain.TabIndex = 3
        '
        'lblHeaderBar
        '
        Me.lblHeaderBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeaderBar.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblHeaderBar.Location = New System.Drawing.Point(0, 0)
        Me.lblHeaderBar.Name = "lblHeaderBar"
        Me.lblHeaderBar.Size = New System.Drawing.Size(288, 32)
        Me.lblHeaderBar.TabIndex = 0
        Me.lblHeaderBar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ucPanelHeaderTwoPosition
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.lblHeaderLeft)
        Me.Controls.Add(Me.lblHeaderRight)
        Me.Controls.Add(Me.lblHeaderBar)
        Me.Name = "ucPanelHeaderTwoPosition"
        Me.Size = New System.Drawing.Size(280, 88)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHeaderBar As System.Windows.Forms.Label

End Class
