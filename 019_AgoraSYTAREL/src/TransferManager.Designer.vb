Partial Class TransferManager
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose([Disposing] As Boolean)
        If [Disposing] Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose([Disposing])
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    Public WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents tvTransferItem As Agora.Needle.NeedleTreeView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblInstruction = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.tvTransferItem = New Agora.Needle.NeedleTreeView()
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
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(176, 296)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(88, 32)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Tag = "@OK&"
        Me.cmdOk.Text = "&Ok"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(272, 296)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 32)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Tag = "@CANCEL&"
        Me.cmdCancel.Text = "&Cancel"
        '
        'tvTransferItem
        '
        Me.tvTransferItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvTransferItem.Location = New System.Drawing.Point(8, 48)
        Me.tvTransferItem.Name = "tvTransferItem"
        Me.tvTransferItem.ShowNodeToolTips = True
        Me.tvTransferItem.Size = New System.Drawing.Size(352, 240)
        Me.tvTransferItem.TabIndex = 1
        '
        'TransferManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 334)
        Me.Controls.Add(Me.tvTransferItem)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblInstruction)
        Me.MinimumSize = New System.Drawing.Size(376, 368)
        Me.Name = "TransferManager"
        Me.Text = "Transfer Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
