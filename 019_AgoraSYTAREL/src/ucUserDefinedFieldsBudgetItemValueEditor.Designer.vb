<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucUserDefinedFieldsBudgetItemValueEditor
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
        Dim TextTipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Me.fps = New FarPoint.Win.Spread.FpSpread
        Me.fpsSheet1 = New FarPoint.Win.Spread.SheetView
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.lblItemsNone = New System.Windows.Forms.Label
        CType(Me.fps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpsSheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fps
        '
        Me.fps.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fps.Location = New System.Drawing.Point(0, 30)
        Me.fps.Name = "fps"
        Me.fps.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpsSheet1})
        Me.fps.Size = New System.Drawing.Size(304, 271)
        Me.fps.TabIndex = 1
        TextTipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TextTipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TextTipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.fps.TextTipAppearance = TextTipAppearance1
        '
        'fpsSheet1
        '
        Me.fpsSheet1.Reset()
        Me.fpsSheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpsSheet1.SheetName = "Sheet1"
        Me.fpsSheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.Location = New System.Drawing.Point(280, 0)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(24, 24)
        Me.cmdRemove.TabIndex = 3
        Me.cmdRemove.Text = "-"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Location = New System.Drawing.Point(254, 0)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(24, 24)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "+"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'lblItemsNone
        '
        Me.lblItemsNone.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblItemsNone.Location = New System.Drawing.Point(0, 0)
        Me.lblItemsNone.Name = "lblItemsNone"
        Me.lblItemsNone.Size = New System.Drawing.Size(304, 301)
        Me.lblItemsNone.TabIndex = 0
        Me.lblItemsNone.Text = "There are no user defined field values to display"
        Me.lblItemsNone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ucUserDefinedFieldsBudgetItemValueEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.fps)
        Me.Controls.Add(Me.lblItemsNone)
        Me.Name = "ucUserDefinedFieldsBudgetItemValueEditor"
        Me.Size = New System.Drawing.Size(304, 301)
        CType(Me.fps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpsSheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fps As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpsSheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents lblItemsNone As System.Windows.Forms.Label

End Class
