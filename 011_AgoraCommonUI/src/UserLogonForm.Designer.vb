<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserLogonForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LbMode As System.Windows.Forms.Label
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents tcUserLogon As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents LbLanguage As System.Windows.Forms.Label
    Friend WithEvents LbUserPassword As System.Windows.Forms.Label
    Friend WithEvents LbUserID As System.Windows.Forms.Label
    Friend WithEvents cbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents cmCancel As System.Windows.Forms.Button
    Friend WithEvents cmOK As System.Windows.Forms.Button
    Friend WithEvents txUserPassword As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txPasswordOld As System.Windows.Forms.TextBox
    Friend WithEvents txPasswordNew As System.Windows.Forms.TextBox
    Friend WithEvents txPasswordConfirm As System.Windows.Forms.TextBox
    Friend WithEvents LbPasswordOld As System.Windows.Forms.Label
    Friend WithEvents LbPasswordNew As System.Windows.Forms.Label
    Friend WithEvents LbPasswordConfirm As System.Windows.Forms.Label
    Friend WithEvents cmPasswordSave As System.Windows.Forms.Button
    Friend WithEvents ImgProducts As System.Windows.Forms.ImageList
    Friend WithEvents lvProducts As System.Windows.Forms.ListView
    Friend WithEvents LbCopyright As System.Windows.Forms.Label
    Friend WithEvents txUserCode As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserLogonForm))
        Me.tcUserLogon = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.LbMode = New System.Windows.Forms.Label
        Me.LbLanguage = New System.Windows.Forms.Label
        Me.LbUserPassword = New System.Windows.Forms.Label
        Me.LbUserID = New System.Windows.Forms.Label
        Me.cbLanguage = New System.Windows.Forms.ComboBox
        Me.cmCancel = New System.Windows.Forms.Button
        Me.cmOK = New System.Windows.Forms.Button
        Me.txUserPassword = New System.Windows.Forms.TextBox
        Me.txUserCode = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.cmPasswordSave = New System.Windows.Forms.Button
        Me.LbPasswordConfirm = New System.Windows.Forms.Label
        Me.LbPasswordNew = New System.Windows.Forms.Label
        Me.LbPasswordOld = New System.Windows.Forms.Label
        Me.txPasswordConfirm = New System.Windows.Forms.TextBox
        Me.txPasswordNew = New System.Windows.Forms.TextBox
        Me.txPasswordOld = New System.Windows.Forms.TextBox
        Me.ImgProducts = New System.Windows.Forms.ImageList(Me.components)
        Me.lvProducts = New System.Windows.Forms.ListView
        Me.colDescription = New System.Windows.Forms.ColumnHeader
        Me.colValue = New System.Windows.Forms.ColumnHeader
        Me.LbCopyright = New System.Windows.Forms.Label
        Me.tcUserLogon.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcUserLogon
        '
        Me.tcUserLogon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcUserLogon.Controls.Add(Me.TabPage1)
        Me.tcUserLogon.Controls.Add(Me.TabPage2)
        Me.tcUserLogon.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tcUserLogon.Location = New System.Drawing.Point(8, 8)
        Me.tcUserLogon.Name = "tcUserLogon"
        Me.tcUserLogon.SelectedIndex = 0
        Me.tcUserLogon.Size = New System.Drawing.Size(438, 186)
        Me.tcUserLogon.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.LbMode)
        Me.TabPage1.Controls.Add(Me.LbLanguage)
        Me.TabPage1.Controls.Add(Me.LbUserPassword)
        Me.TabPage1.Controls.Add(Me.LbUserID)
        Me.TabPage1.Controls.Add(Me.cbLanguage)
        Me.TabPage1.Controls.Add(Me.cmCancel)
        Me.TabPage1.Controls.Add(Me.cmOK)
        Me.TabPage1.Controls.Add(Me.txUserPassword)
        Me.TabPage1.Controls.Add(Me.txUserCode)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(430, 158)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Tag = "@LOGON"
        Me.TabPage1.Text = "Logon"
        '
        'LbMode
        '
        Me.LbMode.AutoSize = True
        Me.LbMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbMode.Location = New System.Drawing.Point(238, 116)
        Me.LbMode.Name = "LbMode"
        Me.LbMode.Size = New System.Drawing.Size(27, 20)
        Me.LbMode.TabIndex = 18
        Me.LbMode.Text = "---"
        Me.LbMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLanguage
        '
        Me.LbLanguage.AutoSize = True
        Me.LbLanguage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbLanguage.Location = New System.Drawing.Point(24, 101)
        Me.LbLanguage.Name = "LbLanguage"
        Me.LbLanguage.Size = New System.Drawing.Size(63, 15)
        Me.LbLanguage.TabIndex = 17
        Me.LbLanguage.Tag = "@LANGUAGE"
        Me.LbLanguage.Text = "Language"
        '
        'LbUserPassword
        '
        Me.LbUserPassword.AutoSize = True
        Me.LbUserPassword.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbUserPassword.Location = New System.Drawing.Point(24, 54)
        Me.LbUserPassword.Name = "LbUserPassword"
        Me.LbUserPassword.Size = New System.Drawing.Size(63, 15)
        Me.LbUserPassword.TabIndex = 16
        Me.LbUserPassword.Tag = "@PASSWORD"
        Me.LbUserPassword.Text = "Password"
        '
        'LbUserID
        '
        Me.LbUserID.AutoSize = True
        Me.LbUserID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbUserID.Location = New System.Drawing.Point(24, 7)
        Me.LbUserID.Name = "LbUserID"
        Me.LbUserID.Size = New System.Drawing.Size(49, 15)
        Me.LbUserID.TabIndex = 15
        Me.LbUserID.Tag = "@USERID"
        Me.LbUserID.Text = "User ID"
        '
        'cbLanguage
        '
        Me.cbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbLanguage.Location = New System.Drawing.Point(24, 121)
        Me.cbLanguage.Name = "cbLanguage"
        Me.cbLanguage.Size = New System.Drawing.Size(192, 24)
        Me.cbLanguage.TabIndex = 14
        '
        'cmCancel
        '
        Me.cmCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmCancel.Location = New System.Drawing.Point(298, 60)
        Me.cmCancel.Name = "cmCancel"
        Me.cmCancel.Size = New System.Drawing.Size(118, 32)
        Me.cmCancel.TabIndex = 13
        Me.cmCancel.Tag = "@CANCEL&"
        Me.cmCancel.Text = "&Cancel"
        '
        'cmOK
        '
        Me.cmOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmOK.Location = New System.Drawing.Point(298, 17)
        Me.cmOK.Name = "cmOK"
        Me.cmOK.Size = New System.Drawing.Size(118, 32)
        Me.cmOK.TabIndex = 0
        Me.cmOK.Tag = "@OK&"
        Me.cmOK.Text = "&OK"
        '
        'txUserPassword
        '
        Me.txUserPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txUserPassword.Location = New System.Drawing.Point(24, 74)
        Me.txUserPassword.Name = "txUserPassword"
        Me.txUserPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txUserPassword.Size = New System.Drawing.Size(192, 22)
        Me.txUserPassword.TabIndex = 11
        '
        'txUserCode
        '
        Me.txUserCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txUserCode.Location = New System.Drawing.Point(24, 27)
        Me.txUserCode.Name = "txUserCode"
        Me.txUserCode.Size = New System.Drawing.Size(192, 22)
        Me.txUserCode.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmPasswordSave)
        Me.TabPage2.Controls.Add(Me.LbPasswordConfirm)
        Me.TabPage2.Controls.Add(Me.LbPasswordNew)
        Me.TabPage2.Controls.Add(Me.LbPasswordOld)
        Me.TabPage2.Controls.Add(Me.txPasswordConfirm)
        Me.TabPage2.Controls.Add(Me.txPasswordNew)
        Me.TabPage2.Controls.Add(Me.txPasswordOld)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(430, 158)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Tag = "@PASSWORD"
        Me.TabPage2.Text = "Password"
        '
        'cmPasswordSave
        '
        Me.cmPasswordSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmPasswordSave.Location = New System.Drawing.Point(298, 17)
        Me.cmPasswordSave.Name = "cmPasswordSave"
        Me.cmPasswordSave.Size = New System.Drawing.Size(118, 32)
        Me.cmPasswordSave.TabIndex = 18
        Me.cmPasswordSave.Tag = "@SAVE&"
        Me.cmPasswordSave.Text = "&Save"
        '
        'LbPasswordConfirm
        '
        Me.LbPasswordConfirm.AutoSize = True
        Me.LbPasswordConfirm.Location = New System.Drawing.Point(24, 101)
        Me.LbPasswordConfirm.Name = "LbPasswordConfirm"
        Me.LbPasswordConfirm.Size = New System.Drawing.Size(110, 15)
        Me.LbPasswordConfirm.TabIndex = 17
        Me.LbPasswordConfirm.Tag = "@PASSWORD_CONF"
        Me.LbPasswordConfirm.Text = "Confirm Password"
        '
        'LbPasswordNew
        '
        Me.LbPasswordNew.AutoSize = True
        Me.LbPasswordNew.Location = New System.Drawing.Point(24, 54)
        Me.LbPasswordNew.Name = "LbPasswordNew"
        Me.LbPasswordNew.Size = New System.Drawing.Size(91, 15)
        Me.LbPasswordNew.TabIndex = 16
        Me.LbPasswordNew.Tag = "@PASSWORD_NEW"
        Me.LbPasswordNew.Text = "New Password"
        '
        'LbPasswordOld
        '
        Me.LbPasswordOld.AutoSize = True
        Me.LbPasswordOld.Location = New System.Drawing.Point(24, 7)
        Me.LbPasswordOld.Name = "LbPasswordOld"
        Me.LbPasswordOld.Size = New System.Drawing.Size(85, 15)
        Me.LbPasswordOld.TabIndex = 15
        Me.LbPasswordOld.Tag = "@PASSWORD_OLD"
        Me.LbPasswordOld.Text = "Old Password"
        '
        'txPasswordConfirm
        '
        Me.txPasswordConfirm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPasswordConfirm.Location = New System.Drawing.Point(24, 121)
        Me.txPasswordConfirm.Name = "txPasswordConfirm"
        Me.txPasswordConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txPasswordConfirm.Size = New System.Drawing.Size(192, 22)
        Me.txPasswordConfirm.TabIndex = 14
        '
        'txPasswordNew
        '
        Me.txPasswordNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPasswordNew.Location = New System.Drawing.Point(24, 74)
        Me.txPasswordNew.Name = "txPasswordNew"
        Me.txPasswordNew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txPasswordNew.Size = New System.Drawing.Size(192, 22)
        Me.txPasswordNew.TabIndex = 13
        '
        'txPasswordOld
        '
        Me.txPasswordOld.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPasswordOld.Location = New System.Drawing.Point(24, 27)
        Me.txPasswordOld.Name = "txPasswordOld"
        Me.txPasswordOld.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txPasswordOld.Size = New System.Drawing.Size(192, 22)
        Me.txPasswordOld.TabIndex = 12
        '
        'ImgProducts
        '
        Me.ImgProducts.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgProducts.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgProducts.TransparentColor = System.Drawing.Color.Transparent
        '
        'lvProducts
        '
        Me.lvProducts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvProducts.BackColor = System.Drawing.SystemColors.Control
        Me.lvProducts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvProducts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDescription, Me.colValue})
        Me.lvProducts.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvProducts.FullRowSelect = True
        Me.lvProducts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvProducts.Location = New System.Drawing.Point(8, 200)
        Me.lvProducts.MultiSelect = False
        Me.lvProducts.Name = "lvProducts"
        Me.lvProducts.Size = New System.Drawing.Size(440, 193)
        Me.lvProducts.TabIndex = 12
        Me.lvProducts.UseCompatibleStateImageBehavior = False
        Me.lvProducts.View = System.Windows.Forms.View.Details
        '
        'colDescription
        '
        Me.colDescription.Tag = "@DESCRIPTION"
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 200
        '
        'colValue
        '
        Me.colValue.Tag = "@VALUE"
        Me.colValue.Text = "Value"
        Me.colValue.Width = 200
        '
        'LbCopyright
        '
        Me.LbCopyright.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LbCopyright.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbCopyright.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LbCopyright.Location = New System.Drawing.Point(8, 397)
        Me.LbCopyright.Name = "LbCopyright"
        Me.LbCopyright.Size = New System.Drawing.Size(440, 55)
        Me.LbCopyright.TabIndex = 13
        Me.LbCopyright.Tag = "@COPYRIGHTINFOR"
        Me.LbCopyright.Text = "Copyright © 2010 Example Software Corp.  All rights reserved"
        '
        'UserLogonForm
        '
        Me.AcceptButton = Me.cmOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.cmCancel
        Me.ClientSize = New System.Drawing.Size(456, 461)
        Me.Controls.Add(Me.LbCopyright)
        Me.Controls.Add(Me.lvProducts)
        Me.Controls.Add(Me.tcUserLogon)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fmUserLogon"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "@USER_LOGON"
        Me.Text = "User Logon"
        Me.tcUserLogon.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
