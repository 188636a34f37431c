Partial Public Class WorkbookUtilityManager
    Inherits System.Windows.Forms.Form

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblUtility As System.Windows.Forms.Label
    Friend WithEvents cboUtility As System.Windows.Forms.ComboBox
    Friend WithEvents tvTransferItem As Agora.Needle.NeedleTreeView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblInstruction = New System.Windows.Forms.Label
        Me.cmdGo = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblUtility = New System.Windows.Forms.Label
        Me.cboUtility = New System.Windows.Forms.ComboBox
        Me.tvTransferItem = New Agora.Needle.NeedleTreeView
        Me.SuspendLayout()
        '
        'lblInstruction
        '
        Me.lblInstruction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInstruction.Location = New System.Drawing.Point(8, 8)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(352, 32)
        Me.lblInstruction.TabIndex = 0
        Me.lblInstruction.Text = "lblInstruction"
        '
        'cmdGo
        '
        Me.cmdGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGo.Location = New System.Drawing.Point(176, 344)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(88, 32)
        Me.cmdGo.TabIndex = 4
        Me.cmdGo.Tag = "@APPLY&"
        Me.cmdGo.Text = "&Apply"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(272, 344)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "Close"
        '
        'lblUtility
        '
        Me.lblUtility.Location = New System.Drawing.Point(8, 48)
        Me.lblUtility.Name = "lblUtility"
        Me.lblUtility.Size = New System.Drawing.Size(120, 20)
        Me.lblUtility.TabIndex = 1
        Me.lblUtility.Tag = "@UTILITY"
        Me.lblUtility.Text = "Utility"
        Me.lblUtility.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboUtility
        '
        Me.cboUtility.Location = New System.Drawing.Point(136, 48)
        Me.cboUtility.Name = "cboUtility"
        Me.cboUtility.Size = New System.Drawing.Size(224, 21)
        Me.cboUtility.TabIndex = 2
        '
        'tvTransferItem
        '
        Me.tvTransferItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvTransferItem.Location = New System.Drawing.Point(8, 80)
        Me.tvTransferItem.Name = "tvTransferItem"
        Me.tvTransferItem.ShowNodeToolTips = True
        Me.tvTransferItem.Size = New System.Drawing.Size(352, 256)
        Me.tvTransferItem.TabIndex = 3
        '
        'WorkbookUtilityManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 382)
        Me.Controls.Add(Me.tvTransferItem)
        Me.Controls.Add(Me.lblUtility)
        Me.Controls.Add(Me.cboUtility)
        Me.Controls.Add(Me.cmdGo)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblInstruction)
        Me.MinimumSize = New System.Drawing.Size(376, 368)
        Me.Name = "WorkbookUtilityManager"
        Me.Text = "Transfer Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
