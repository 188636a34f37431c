Partial Class Reminder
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

  Friend WithEvents tvDispatchItem As Agora.Needle.NeedleTreeView
  Friend WithEvents lblDateDue As System.Windows.Forms.Label
  Friend WithEvents dtpDateDue As Agora.Needle.ucDateTimePicker
  Friend WithEvents cmdOk As System.Windows.Forms.Button
  Friend WithEvents cmdCancel As System.Windows.Forms.Button
  Friend WithEvents txtFrom As System.Windows.Forms.TextBox
  Friend WithEvents lblFrom As System.Windows.Forms.Label
  Friend WithEvents lblSubject As System.Windows.Forms.Label
  Friend WithEvents txtSubject As System.Windows.Forms.TextBox
  Friend WithEvents txtMessage As System.Windows.Forms.TextBox
  Friend WithEvents lblMessage As System.Windows.Forms.Label
  Friend WithEvents chkIsZipAttachments As System.Windows.Forms.CheckBox
  Friend WithEvents grpAttachments As System.Windows.Forms.GroupBox
  Friend WithEvents lblDispatchItems As System.Windows.Forms.Label
  Friend WithEvents cmdAttachmentDelete As System.Windows.Forms.Button
  Friend WithEvents lvAttachments As System.Windows.Forms.ListView
  Friend WithEvents FileName As System.Windows.Forms.ColumnHeader
  Friend WithEvents cmdAssistAttachments As System.Windows.Forms.Button
  Friend WithEvents lblAttachments As System.Windows.Forms.Label

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.cmdOk = New System.Windows.Forms.Button
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.chkIsZipAttachments = New System.Windows.Forms.CheckBox
    Me.txtFrom = New System.Windows.Forms.TextBox
    Me.lblFrom = New System.Windows.Forms.Label
    Me.lblSubject = New System.Windows.Forms.Label
    Me.txtSubject = New System.Windows.Forms.TextBox
    Me.txtMessage = New System.Windows.Forms.TextBox
    Me.lblMessage = New System.Windows.Forms.Label
    Me.grpAttachments = New System.Windows.Forms.GroupBox
    Me.tvDispatchItem = New Agora.Needle.NeedleTreeView
    Me.lblDispatchItems = New System.Windows.Forms.Label
    Me.cmdAttachmentDelete = New System.Windows.Forms.Button
    Me.lvAttachments = New System.Windows.Forms.ListView
    Me.FileName = New System.Windows.Forms.ColumnHeader
    Me.cmdAssistAttachments = New System.Windows.Forms.Button
    Me.lblAttachments = New System.Windows.Forms.Label
    Me.lblDateDue = New System.Windows.Forms.Label
    Me.dtpDateDue = New Agora.Needle.ucDateTimePicker
    Me.grpAttachments.SuspendLayout()
    Me.SuspendLayout()
    '
    'cmdOk
    '
    Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdOk.Location = New System.Drawing.Point(174, 540)
    Me.cmdOk.Name = "cmdOk"
    Me.cmdOk.Size = New System.Drawing.Size(88, 32)
    Me.cmdOk.TabIndex = 9
    Me.cmdOk.Tag = "@OK&"
    Me.cmdOk.Text = "&Ok"
    '
    'cmdCancel
    '
    Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdCancel.Location = New System.Drawing.Point(270, 540)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(88, 32)
    Me.cmdCancel.TabIndex = 10
    Me.cmdCancel.Tag = "@CANCEL&"
    Me.cmdCancel.Text = "&Cancel"
    '
    'chkIsZipAttachments
    '
    Me.chkIsZipAttachments.Checked = True
    Me.chkIsZipAttachments.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkIsZipAttachments.Location = New System.Drawing.Point(8, 16)
    Me.chkIsZipAttachments.Name = "chkIsZipAttachments"
    Me.chkIsZipAttachments.Size = New System.Drawing.Size(256, 24)
    Me.chkIsZipAttachments.TabIndex = 0
    Me.chkIsZipAttachments.Tag = "@ZIP_ATTACHMENT"
    Me.chkIsZipAttachments.Text = "Zip Attachments"
    '
    'txtFrom
    '
    Me.txtFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFrom.Enabled = False
    Me.txtFrom.Location = New System.Drawing.Point(120, 8)
    Me.txtFrom.Name = "txtFrom"
    Me.txtFrom.Size = New System.Drawing.Size(238, 20)
    Me.txtFrom.TabIndex = 1
    '
    'lblFrom
    '
    Me.lblFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblFrom.Location = New System.Drawing.Point(8, 8)
    Me.lblFrom.Name = "lblFrom"
    Me.lblFrom.Size = New System.Drawing.Size(100, 20)
    Me.lblFrom.TabIndex = 0
    Me.lblFrom.Tag = "@FROM"
    Me.lblFrom.Text = "From"
    Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblSubject
    '
    Me.lblSubject.Location = New System.Drawing.Point(8, 40)
    Me.lblSubject.Name = "lblSubject"
    Me.lblSubject.Size = New System.Drawing.Size(100, 20)
    Me.lblSubject.TabIndex = 2
    Me.lblSubject.Tag = "@SUBJECT"
    Me.lblSubject.Text = "Subject"
    Me.lblSubject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtSubject
    '
    Me.txtSubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSubject.Location = New System.Drawing.Point(120, 40)
    Me.txtSubject.Name = "txtSubject"
    Me.txtSubject.Size = New System.Drawing.Size(238, 20)
    Me.txtSubject.TabIndex = 3
    '
    'txtMessage
    '
    Me.txtMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtMessage.Location = New System.Drawing.Point(120, 72)
    Me.txtMessage.Multiline = True
    Me.txtMessage.Name = "txtMessage"
    Me.txtMessage.Size = New System.Drawing.Size(238, 80)
    Me.txtMessage.TabIndex = 5
    '
    'lblMessage
    '
    Me.lblMessage.Location = New System.Drawing.Point(8, 72)
    Me.lblMessage.Name = "lblMessage"
    Me.lblMessage.Size = New System.Drawing.Size(100, 20)
    Me.lblMessage.TabIndex = 4
    Me.lblMessage.Tag = "@MESSAGE"
    Me.lblMessage.Text = "Message"
    Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'grpAttachments
    '
    Me.grpAttachments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpAttachments.Controls.Add(Me.tvDispatchItem)
    Me.grpAttachments.Controls.Add(Me.lblDispatchItems)
    Me.grpAttachments.Controls.Add(Me.cmdAttachmentDelete)
    Me.grpAttachments.Controls.Add(Me.lvAttachments)
    Me.grpAttachments.Controls.Add(Me.cmdAssistAttachments)
    Me.grpAttachments.Controls.Add(Me.lblAttachments)
    Me.grpAttachments.Controls.Add(Me.chkIsZipAttachments)
    Me.grpAttachments.Location = New System.Drawing.Point(8, 194)
    Me.grpAttachments.Name = "grpAttachments"
    Me.grpAttachments.Size = New System.Drawing.Size(350, 338)
    Me.grpAttachments.TabIndex = 8
    Me.grpAttachments.TabStop = False
    Me.grpAttachments.Tag = "@BGT_DISPATTACH"
    Me.grpAttachments.Text = "Attachments"
    '
    'tvDispatchItem
    '
    Me.tvDispatchItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tvDispatchItem.Location = New System.Drawing.Point(8, 63)
    Me.tvDispatchItem.Name = "tvDispatchItem"
    Me.tvDispatchItem.ShowNodeToolTips = True
    Me.tvDispatchItem.Size = New System.Drawing.Size(302, 144)
    Me.tvDispatchItem.TabIndex = 2
    '
    'lblDispatchItems
    '
    Me.lblDispatchItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblDispatchItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDispatchItems.Location = New System.Drawing.Point(8, 40)
    Me.lblDispatchItems.Name = "lblDispatchItems"
    Me.lblDispatchItems.Size = New System.Drawing.Size(334, 20)
    Me.lblDispatchItems.TabIndex = 1
    Me.lblDispatchItems.Tag = "@BUDGET_WB"
    Me.lblDispatchItems.Text = "Budget Workbooks"
    Me.lblDispatchItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cmdAttachmentDelete
    '
    Me.cmdAttachmentDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdAttachmentDelete.ImageIndex = 0
    Me.cmdAttachmentDelete.Location = New System.Drawing.Point(318, 264)
    Me.cmdAttachmentDelete.Name = "cmdAttachmentDelete"
    Me.cmdAttachmentDelete.Size = New System.Drawing.Size(23, 24)
    Me.cmdAttachmentDelete.TabIndex = 6
    '
    'lvAttachments
    '
    Me.lvAttachments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lvAttachments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileName})
    Me.lvAttachments.FullRowSelect = True
    Me.lvAttachments.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.lvAttachments.HideSelection = False
    Me.lvAttachments.Location = New System.Drawing.Point(8, 242)
    Me.lvAttachments.Name = "lvAttachments"
    Me.lvAttachments.Size = New System.Drawing.Size(302, 88)
    Me.lvAttachments.TabIndex = 4
    Me.lvAttachments.UseCompatibleStateImageBehavior = False
    Me.lvAttachments.View = System.Windows.Forms.View.Details
    '
    'FileName
    '
    Me.FileName.Text = "File name"
    Me.FileName.Width = 297
    '
    'cmdAssistAttachments
    '
    Me.cmdAssistAttachments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdAssistAttachments.Location = New System.Drawing.Point(318, 242)
    Me.cmdAssistAttachments.Name = "cmdAssistAttachments"
    Me.cmdAssistAttachments.Size = New System.Drawing.Size(23, 23)
    Me.cmdAssistAttachments.TabIndex = 5
    Me.cmdAssistAttachments.Text = "..."
    '
    'lblAttachments
    '
    Me.lblAttachments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblAttachments.Location = New System.Drawing.Point(8, 210)
    Me.lblAttachments.Name = "lblAttachments"
    Me.lblAttachments.Size = New System.Drawing.Size(302, 28)
    Me.lblAttachments.TabIndex = 3
    Me.lblAttachments.Tag = "@OTHER_ATTACH"
    Me.lblAttachments.Text = "Other Attachments"
    Me.lblAttachments.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblDateDue
    '
    Me.lblDateDue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDateDue.Location = New System.Drawing.Point(8, 161)
    Me.lblDateDue.Name = "lblDateDue"
    Me.lblDateDue.Size = New System.Drawing.Size(100, 20)
    Me.lblDateDue.TabIndex = 6
    Me.lblDateDue.Tag = "@DUE_DATE"
    Me.lblDateDue.Text = "Date Due"
    Me.lblDateDue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'dtpDateDue
    '
    Me.dtpDateDue.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.dtpDateDue.Location = New System.Drawing.Point(120, 160)
    Me.dtpDateDue.MinimumSize = New System.Drawing.Size(80, 21)
    Me.dtpDateDue.Name = "dtpDateDue"
    Me.dtpDateDue.NoDateValue = New Date(1899, 1, 1, 0, 0, 0, 0)
    Me.dtpDateDue.ShowTime = False
    Me.dtpDateDue.Size = New System.Drawing.Size(198, 21)
    Me.dtpDateDue.TabIndex = 7
    Me.dtpDateDue.TextBoxPad = 9
    Me.dtpDateDue.Value = New Date(1899, 1, 1, 0, 0, 0, 0)
    '
    'Reminder
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(366, 578)
    Me.Controls.Add(Me.dtpDateDue)
    Me.Controls.Add(Me.lblDateDue)
    Me.Controls.Add(Me.grpAttachments)
    Me.Controls.Add(Me.txtFrom)
    Me.Controls.Add(Me.txtSubject)
    Me.Controls.Add(Me.txtMessage)
    Me.Controls.Add(Me.lblFrom)
    Me.Controls.Add(Me.cmdOk)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.lblSubject)
    Me.Controls.Add(Me.lblMessage)
    Me.MinimumSize = New System.Drawing.Size(368, 528)
    Me.Name = "Reminder"
    Me.grpAttachments.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
