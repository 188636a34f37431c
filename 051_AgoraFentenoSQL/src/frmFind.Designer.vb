Partial Public Class frmFind
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFind))
        Me.btnFind = New System.Windows.Forms.Button
        Me.txtboxFind = New System.Windows.Forms.TextBox
        Me.lblFindWhat = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.chkFindMatchCase = New System.Windows.Forms.CheckBox
        Me.chkFindMatchWholeWord = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnFind
        '
        Me.btnFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFind.Location = New System.Drawing.Point(237, 49)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(114, 23)
        Me.btnFind.TabIndex = 6
        Me.btnFind.Tag = "@FIND_NEXT"
        Me.btnFind.Text = "Find &Next"
        '
        'txtboxFind
        '
        Me.txtboxFind.Location = New System.Drawing.Point(6, 23)
        Me.txtboxFind.Name = "txtboxFind"
        Me.txtboxFind.Size = New System.Drawing.Size(345, 20)
        Me.txtboxFind.TabIndex = 3
        '
        'lblFindWhat
        '
        Me.lblFindWhat.AutoSize = True
        Me.lblFindWhat.Location = New System.Drawing.Point(4, 5)
        Me.lblFindWhat.Name = "lblFindWhat"
        Me.lblFindWhat.Size = New System.Drawing.Size(59, 13)
        Me.lblFindWhat.TabIndex = 9
        Me.lblFindWhat.Tag = "@FIND_WHAT"
        Me.lblFindWhat.Text = "Find What:"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(237, 74)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(114, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Tag = "@CLOSE2&"
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkFindMatchCase
        '
        Me.chkFindMatchCase.AutoSize = True
        Me.chkFindMatchCase.Location = New System.Drawing.Point(6, 53)
        Me.chkFindMatchCase.Name = "chkFindMatchCase"
        Me.chkFindMatchCase.Size = New System.Drawing.Size(83, 17)
        Me.chkFindMatchCase.TabIndex = 11
        Me.chkFindMatchCase.Tag = "@MATCH_CASE"
        Me.chkFindMatchCase.Text = "Match Case"
        Me.chkFindMatchCase.UseVisualStyleBackColor = True
        '
        'chkFindMatchWholeWord
        '
        Me.chkFindMatchWholeWord.AutoSize = True
        Me.chkFindMatchWholeWord.Location = New System.Drawing.Point(6, 73)
        Me.chkFindMatchWholeWord.Name = "chkFindMatchWholeWord"
        Me.chkFindMatchWholeWord.Size = New System.Drawing.Size(119, 17)
        Me.chkFindMatchWholeWord.TabIndex = 12
        Me.chkFindMatchWholeWord.TabStop = False
        Me.chkFindMatchWholeWord.Tag = "@MATCH_WHOLE_WD"
        Me.chkFindMatchWholeWord.Text = "Match Whole Word"
        Me.chkFindMatchWholeWord.UseVisualStyleBackColor = True
        '
        'frmFind
        '
        Me.AcceptButton = Me.btnFind
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(358, 104)
        Me.Controls.Add(Me.chkFindMatchWholeWord)
        Me.Controls.Add(Me.chkFindMatchCase)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblFindWhat)
        Me.Controls.Add(Me.txtboxFind)
        Me.Controls.Add(Me.btnFind)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "@FIND&"
        Me.Text = "Find"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents txtboxFind As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkFindMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkFindMatchWholeWord As System.Windows.Forms.CheckBox
    Friend WithEvents lblFindWhat As System.Windows.Forms.Label
End Class
