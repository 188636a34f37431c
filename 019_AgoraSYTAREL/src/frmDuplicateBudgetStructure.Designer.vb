<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDuplicateBudgetStructure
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
        Me.components = New System.ComponentModel.Container()
        Me.txtBudgetName = New System.Windows.Forms.TextBox()
        Me.chkIsDuplicateWorkbooks = New System.Windows.Forms.CheckBox()
        Me.lblBudgetName = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtBudgetName
        '
        Me.txtBudgetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBudgetName.Location = New System.Drawing.Point(140, 9)
        Me.txtBudgetName.MaxLength = 40
        Me.txtBudgetName.Name = "txtBudgetName"
        Me.txtBudgetName.Size = New System.Drawing.Size(279, 20)
        Me.txtBudgetName.TabIndex = 1
        '
        'chkIsDuplicateWorkbooks
        '
        Me.chkIsDuplicateWorkbooks.AutoSize = True
        Me.chkIsDuplicateWorkbooks.Location = New System.Drawing.Point(140, 35)
        Me.chkIsDuplicateWorkbooks.Name = "chkIsDuplicateWorkbooks"
        Me.chkIsDuplicateWorkbooks.Size = New System.Drawing.Size(119, 17)
        Me.chkIsDuplicateWorkbooks.TabIndex = 2
        Me.chkIsDuplicateWorkbooks.Tag = "@INCLUDE_WB"
        Me.chkIsDuplicateWorkbooks.Text = "Include Workbooks"
        '
        'lblBudgetName
        '
        Me.lblBudgetName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBudgetName.Location = New System.Drawing.Point(12, 9)
        Me.lblBudgetName.Name = "lblBudgetName"
        Me.lblBudgetName.Size = New System.Drawing.Size(100, 20)
        Me.lblBudgetName.TabIndex = 0
        Me.lblBudgetName.Tag = "@BGT_NAME"
        Me.lblBudgetName.Text = "Budget Name"
        Me.lblBudgetName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(139, 57)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(88, 32)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Tag = "@HELP&"
        Me.cmdHelp.Text = "Help"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(331, 57)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 32)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Tag = "@CANCEL&"
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(235, 57)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(88, 32)
        Me.cmdOk.TabIndex = 4
        Me.cmdOk.Tag = "@OK&"
        Me.cmdOk.Text = "&OK"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'frmDuplicateBudgetStructure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 101)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtBudgetName)
        Me.Controls.Add(Me.chkIsDuplicateWorkbooks)
        Me.Controls.Add(Me.lblBudgetName)
        Me.MinimumSize = New System.Drawing.Size(439, 135)
        Me.Name = "frmDuplicateBudgetStructure"
        Me.Tag = "@BUDGET_STRTDUP"
        Me.Text = "Duplicate Budget Structure"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBudgetName As System.Windows.Forms.TextBox
    Friend WithEvents chkIsDuplicateWorkbooks As System.Windows.Forms.CheckBox
    Friend WithEvents lblBudgetName As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
