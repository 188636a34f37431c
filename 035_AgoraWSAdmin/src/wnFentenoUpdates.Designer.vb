<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class wnFentenoUpdates
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmClose = New System.Windows.Forms.Button
        Me.UcFentenoUpdates1 = New Global.Agora.CommonUI.FentenoUpdatesControl
        Me.SuspendLayout()
        '
        'cmClose
        '
        Me.cmClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmClose.Location = New System.Drawing.Point(510, 363)
        Me.cmClose.Name = "cmClose"
        Me.cmClose.Size = New System.Drawing.Size(134, 25)
        Me.cmClose.TabIndex = 1
        Me.cmClose.Text = "&Close"
        Me.cmClose.UseVisualStyleBackColor = True
        '
        'UcFentenoUpdates1
        '
        Me.UcFentenoUpdates1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UcFentenoUpdates1.Location = New System.Drawing.Point(4, 1)
        Me.UcFentenoUpdates1.Name = "UcFentenoUpdates1"
        Me.UcFentenoUpdates1.Size = New System.Drawing.Size(641, 355)
        Me.UcFentenoUpdates1.TabIndex = 0
        '
        'wnFentenoUpdates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(656, 390)
        Me.Controls.Add(Me.cmClose)
        Me.Controls.Add(Me.UcFentenoUpdates1)
        Me.Name = "wnFentenoUpdates"
        Me.Text = "Fenteno Updates"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcFentenoUpdates1 As Global.Agora.CommonUI.FentenoUpdatesControl
    Friend WithEvents cmClose As System.Windows.Forms.Button
End Class
