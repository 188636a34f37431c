<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VisualiserForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VisualiserForm))
        Me.txtValueTo = New System.Windows.Forms.TextBox()
        Me.splMain = New System.Windows.Forms.SplitContainer()
        Me.lblValueFrom = New System.Windows.Forms.Label()
        Me.txtValueFrom = New System.Windows.Forms.TextBox()
        Me.lvlValueTo = New System.Windows.Forms.Label()
        Me.chkWordWrap = New System.Windows.Forms.CheckBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtValueTo
        '
        Me.txtValueTo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValueTo.BackColor = System.Drawing.SystemColors.Window
        Me.txtValueTo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValueTo.Location = New System.Drawing.Point(0, 28)
        Me.txtValueTo.Multiline = True
        Me.txtValueTo.Name = "txtValueTo"
        Me.txtValueTo.ReadOnly = True
        Me.txtValueTo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtValueTo.Size = New System.Drawing.Size(315, 96)
        Me.txtValueTo.TabIndex = 1
        '
        'splMain
        '
        Me.splMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splMain.Location = New System.Drawing.Point(5, 4)
        Me.splMain.Name = "splMain"
        Me.splMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splMain.Panel1
        '
        Me.splMain.Panel1.Controls.Add(Me.lblValueFrom)
        Me.splMain.Panel1.Controls.Add(Me.txtValueFrom)
        '
        'splMain.Panel2
        '
        Me.splMain.Panel2.Controls.Add(Me.lvlValueTo)
        Me.splMain.Panel2.Controls.Add(Me.txtValueTo)
        Me.splMain.Size = New System.Drawing.Size(315, 247)
        Me.splMain.SplitterDistance = 116
        Me.splMain.TabIndex = 1
        '
        'lblValueFrom
        '
        Me.lblValueFrom.AutoSize = True
        Me.lblValueFrom.Location = New System.Drawing.Point(3, 9)
        Me.lblValueFrom.Name = "lblValueFrom"
        Me.lblValueFrom.Size = New System.Drawing.Size(60, 13)
        Me.lblValueFrom.TabIndex = 1
        Me.lblValueFrom.Tag = "@XLB_FILTER_FRM"
        Me.lblValueFrom.Text = "Value From"
        '
        'txtValueFrom
        '
        Me.txtValueFrom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValueFrom.BackColor = System.Drawing.SystemColors.Window
        Me.txtValueFrom.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValueFrom.Location = New System.Drawing.Point(0, 33)
        Me.txtValueFrom.Multiline = True
        Me.txtValueFrom.Name = "txtValueFrom"
        Me.txtValueFrom.ReadOnly = True
        Me.txtValueFrom.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtValueFrom.Size = New System.Drawing.Size(315, 80)
        Me.txtValueFrom.TabIndex = 0
        '
        'lvlValueTo
        '
        Me.lvlValueTo.AutoSize = True
        Me.lvlValueTo.Location = New System.Drawing.Point(3, 5)
        Me.lvlValueTo.Name = "lvlValueTo"
        Me.lvlValueTo.Size = New System.Drawing.Size(50, 13)
        Me.lvlValueTo.TabIndex = 2
        Me.lvlValueTo.Tag = "@XLB_FILTER_TO"
        Me.lvlValueTo.Text = "Value To"
        '
        'chkWordWrap
        '
        Me.chkWordWrap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWordWrap.AutoSize = True
        Me.chkWordWrap.Checked = True
        Me.chkWordWrap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWordWrap.Location = New System.Drawing.Point(333, 40)
        Me.chkWordWrap.Name = "chkWordWrap"
        Me.chkWordWrap.Size = New System.Drawing.Size(76, 17)
        Me.chkWordWrap.TabIndex = 1
        Me.chkWordWrap.Tag = "@WRAP_TEXT"
        Me.chkWordWrap.Text = "Wrap Text"
        Me.chkWordWrap.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(333, 7)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(91, 25)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Tag = "@OK&"
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'txtValue
        '
        Me.txtValue.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValue.Location = New System.Drawing.Point(5, 4)
        Me.txtValue.Multiline = True
        Me.txtValue.Name = "txtValue"
        Me.txtValue.ReadOnly = True
        Me.txtValue.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtValue.Size = New System.Drawing.Size(315, 247)
        Me.txtValue.TabIndex = 3
        '
        'VisualiserForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 254)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.chkWordWrap)
        Me.Controls.Add(Me.splMain)
        Me.Controls.Add(Me.txtValue)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(444, 288)
        Me.Name = "VisualiserForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Visualiser"
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel1.PerformLayout()
        Me.splMain.Panel2.ResumeLayout(False)
        Me.splMain.Panel2.PerformLayout()
        Me.splMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents chkWordWrap As System.Windows.Forms.CheckBox
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents lblValueFrom As System.Windows.Forms.Label
    Public WithEvents lvlValueTo As System.Windows.Forms.Label
    Public WithEvents txtValueTo As System.Windows.Forms.TextBox
    Public WithEvents txtValueFrom As System.Windows.Forms.TextBox
    Public WithEvents splMain As System.Windows.Forms.SplitContainer
    Public WithEvents txtValue As System.Windows.Forms.TextBox
End Class
