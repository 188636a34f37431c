<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucNotesEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Me.fps = New FarPoint.Win.Spread.FpSpread()
        Me.fpsSheet1 = New FarPoint.Win.Spread.SheetView()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.lblNotesNone = New System.Windows.Forms.Label()
        CType(Me.fps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpsSheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fps
        '
        Me.fps.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fps.Location = New System.Drawing.Point(0, 30)
        Me.fps.Name = "fps"
        Me.fps.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpsSheet1})
        Me.fps.Size = New System.Drawing.Size(377, 403)
        Me.fps.TabIndex = 1
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.fps.TextTipAppearance = TipAppearance1
        '
        'fpsSheet1
        '
        Me.fpsSheet1.Reset()
        Me.fpsSheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpsSheet1.SheetName = "Sheet1"
        Me.fpsSheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(353, 0)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(24, 24)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "X"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.Location = New System.Drawing.Point(327, 0)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(24, 24)
        Me.cmdNew.TabIndex = 3
        Me.cmdNew.Text = "*"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'lblNotes
        '
        Me.lblNotes.AutoSize = True
        Me.lblNotes.Location = New System.Drawing.Point(3, 6)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(35, 13)
        Me.lblNotes.TabIndex = 0
        Me.lblNotes.Tag = "@NOTES"
        Me.lblNotes.Text = "Notes"
        '
        'lblNotesNone
        '
        Me.lblNotesNone.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblNotesNone.Location = New System.Drawing.Point(0, 30)
        Me.lblNotesNone.Name = "lblNotesNone"
        Me.lblNotesNone.Size = New System.Drawing.Size(377, 403)
        Me.lblNotesNone.TabIndex = 2
        Me.lblNotesNone.Text = "There are no notes for the selected item"
        Me.lblNotesNone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ucNotesEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.fps)
        Me.Controls.Add(Me.lblNotesNone)
        Me.Name = "ucNotesEditor"
        Me.Size = New System.Drawing.Size(377, 433)
        CType(Me.fps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpsSheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fps As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpsSheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents lblNotesNone As System.Windows.Forms.Label

End Class
