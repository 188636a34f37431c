Partial Class ContactManager
	Inherits System.Windows.Forms.Form

#region " Windows Form Designer generated code "

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdAction As System.Windows.Forms.Button
    Friend WithEvents rcsRecordIndex As Agora.Needle.RecordSelector
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents txtFacsimile As System.Windows.Forms.TextBox
    Friend WithEvents lblFacsimile As System.Windows.Forms.Label
    Friend WithEvents txtTelephone As System.Windows.Forms.TextBox
    Friend WithEvents lblTelephone As System.Windows.Forms.Label
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContactManager))
    Me.cmdClose = New System.Windows.Forms.Button()
    Me.cmdAction = New System.Windows.Forms.Button()
    Me.txtName = New System.Windows.Forms.TextBox()
    Me.lblName = New System.Windows.Forms.Label()
    Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
    Me.rcsRecordIndex = New Agora.Needle.RecordSelector()
    Me.txtDescription = New System.Windows.Forms.TextBox()
    Me.lblDescription = New System.Windows.Forms.Label()
    Me.txtEmail = New System.Windows.Forms.TextBox()
    Me.lblEmail = New System.Windows.Forms.Label()
    Me.txtTelephone = New System.Windows.Forms.TextBox()
    Me.lblTelephone = New System.Windows.Forms.Label()
    Me.txtFacsimile = New System.Windows.Forms.TextBox()
    Me.lblFacsimile = New System.Windows.Forms.Label()
    CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'cmdClose
    '
    Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdClose.Location = New System.Drawing.Point(408, 166)
    Me.cmdClose.Name = "cmdClose"
    Me.cmdClose.Size = New System.Drawing.Size(88, 32)
    Me.cmdClose.TabIndex = 12
    Me.cmdClose.Tag = "@CLOSE&"
    Me.cmdClose.Text = "&Close"
    '
    'cmdAction
    '
    Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
    Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.cmdAction.Location = New System.Drawing.Point(312, 166)
    Me.cmdAction.Name = "cmdAction"
    Me.cmdAction.Size = New System.Drawing.Size(88, 32)
    Me.cmdAction.TabIndex = 11
    Me.cmdAction.Text = "&Action"
    '
    'txtName
    '
    Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtName.Location = New System.Drawing.Point(136, 8)
    Me.txtName.MaxLength = 50
    Me.txtName.Name = "txtName"
    Me.txtName.Size = New System.Drawing.Size(360, 20)
    Me.txtName.TabIndex = 1
    '
    'lblName
    '
    Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblName.Location = New System.Drawing.Point(8, 8)
    Me.lblName.Name = "lblName"
    Me.lblName.Size = New System.Drawing.Size(120, 20)
    Me.lblName.TabIndex = 0
    Me.lblName.Tag = "@NAME"
    Me.lblName.Text = "Name"
    Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'ErrorProvider1
    '
    Me.ErrorProvider1.ContainerControl = Me
    '
    'rcsRecordIndex
    '
    Me.rcsRecordIndex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.rcsRecordIndex.BackColor = System.Drawing.SystemColors.Control
    Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsBrowse
    Me.rcsRecordIndex.IsAllowCommandDelete = True
    Me.rcsRecordIndex.IsAllowCommandFirst = True
    Me.rcsRecordIndex.IsAllowCommandGoto = True
    Me.rcsRecordIndex.IsAllowCommandLast = True
    Me.rcsRecordIndex.IsAllowCommandNew = True
    Me.rcsRecordIndex.IsAllowCommandNext = True
    Me.rcsRecordIndex.IsAllowCommandPrevious = True
    Me.rcsRecordIndex.IsAllowCommandSave = True
    Me.rcsRecordIndex.IsShowContextMenu = True
    Me.rcsRecordIndex.IsShowLabelRecord = False
    Me.rcsRecordIndex.IsShowLabelRecordCount = True
    Me.rcsRecordIndex.IsShowTextBoxRecord = True
    Me.rcsRecordIndex.Location = New System.Drawing.Point(8, 171)
    Me.rcsRecordIndex.Name = "rcsRecordIndex"
    Me.rcsRecordIndex.RecordCount = 0
    Me.rcsRecordIndex.RecordCurrent = 1
    Me.rcsRecordIndex.Size = New System.Drawing.Size(340, 23)
    Me.rcsRecordIndex.TabIndex = 10
    '
    'txtDescription
    '
    Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtDescription.Location = New System.Drawing.Point(136, 40)
    Me.txtDescription.MaxLength = 80
    Me.txtDescription.Name = "txtDescription"
    Me.txtDescription.Size = New System.Drawing.Size(360, 20)
    Me.txtDescription.TabIndex = 3
    '
    'lblDescription
    '
    Me.lblDescription.Location = New System.Drawing.Point(8, 40)
    Me.lblDescription.Name = "lblDescription"
    Me.lblDescription.Size = New System.Drawing.Size(120, 20)
    Me.lblDescription.TabIndex = 2
    Me.lblDescription.Tag = "@DESCRIPTION"
    Me.lblDescription.Text = "Description"
    Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtEmail
    '
    Me.txtEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtEmail.Location = New System.Drawing.Point(136, 72)
    Me.txtEmail.MaxLength = 50
    Me.txtEmail.Name = "txtEmail"
    Me.txtEmail.Size = New System.Drawing.Size(360, 20)
    Me.txtEmail.TabIndex = 5
    '
    'lblEmail
    '
    Me.lblEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblEmail.Location = New System.Drawing.Point(8, 72)
    Me.lblEmail.Name = "lblEmail"
    Me.lblEmail.Size = New System.Drawing.Size(120, 20)
    Me.lblEmail.TabIndex = 4
    Me.lblEmail.Tag = "@EMAIL_ADDRESS"
    Me.lblEmail.Text = "Email Address"
    Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtTelephone
    '
    Me.txtTelephone.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtTelephone.Location = New System.Drawing.Point(136, 104)
    Me.txtTelephone.MaxLength = 50
    Me.txtTelephone.Name = "txtTelephone"
    Me.txtTelephone.Size = New System.Drawing.Size(360, 20)
    Me.txtTelephone.TabIndex = 7
    '
    'lblTelephone
    '
    Me.lblTelephone.Location = New System.Drawing.Point(8, 104)
    Me.lblTelephone.Name = "lblTelephone"
    Me.lblTelephone.Size = New System.Drawing.Size(120, 20)
    Me.lblTelephone.TabIndex = 6
    Me.lblTelephone.Tag = "@TELEPHONE"
    Me.lblTelephone.Text = "Telephone"
    Me.lblTelephone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtFacsimile
    '
    Me.txtFacsimile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFacsimile.Location = New System.Drawing.Point(136, 135)
    Me.txtFacsimile.MaxLength = 50
    Me.txtFacsimile.Name = "txtFacsimile"
    Me.txtFacsimile.Size = New System.Drawing.Size(360, 20)
    Me.txtFacsimile.TabIndex = 9
    '
    'lblFacsimile
    '
    Me.lblFacsimile.Location = New System.Drawing.Point(8, 135)
    Me.lblFacsimile.Name = "lblFacsimile"
    Me.lblFacsimile.Size = New System.Drawing.Size(120, 20)
    Me.lblFacsimile.TabIndex = 8
    Me.lblFacsimile.Tag = "@FACSIMILE"
    Me.lblFacsimile.Text = "Facsimile"
    Me.lblFacsimile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'ContactManager
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(504, 207)
    Me.Controls.Add(Me.txtFacsimile)
    Me.Controls.Add(Me.lblFacsimile)
    Me.Controls.Add(Me.txtTelephone)
    Me.Controls.Add(Me.lblTelephone)
    Me.Controls.Add(Me.txtEmail)
    Me.Controls.Add(Me.txtDescription)
    Me.Controls.Add(Me.txtName)
    Me.Controls.Add(Me.lblEmail)
    Me.Controls.Add(Me.lblDescription)
    Me.Controls.Add(Me.cmdAction)
    Me.Controls.Add(Me.rcsRecordIndex)
    Me.Controls.Add(Me.lblName)
    Me.Controls.Add(Me.cmdClose)
    Me.MinimumSize = New System.Drawing.Size(512, 241)
    Me.Name = "ContactManager"
    Me.Text = "Contact Manager"
    CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

#End Region

End Class
