Partial Class FilterBasicManager
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblExpression As System.Windows.Forms.Label
    Friend WithEvents rtbExpression As System.Windows.Forms.RichTextBox
    Friend WithEvents cmdAssistExpression As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterBasicManager))
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdAction = New System.Windows.Forms.Button
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.rcsRecordIndex = New Agora.Needle.RecordSelector
        Me.lblExpression = New System.Windows.Forms.Label
        Me.rtbExpression = New System.Windows.Forms.RichTextBox
        Me.cmdAssistExpression = New System.Windows.Forms.Button
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(410, 136)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 7
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "Close"
        '
        'cmdAction
        '
        Me.cmdAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAction.Image = CType(resources.GetObject("cmdAction.Image"), System.Drawing.Image)
        Me.cmdAction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAction.Location = New System.Drawing.Point(314, 136)
        Me.cmdAction.Name = "cmdAction"
        Me.cmdAction.Size = New System.Drawing.Size(88, 32)
        Me.cmdAction.TabIndex = 6
        Me.cmdAction.Text = "&Action"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(160, 8)
        Me.txtDescription.MaxLength = 100
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(304, 20)
        Me.txtDescription.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(8, 8)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(144, 20)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Tag = "@DESCRIPTION"
        Me.lblDescription.Text = "Description"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'rcsRecordIndex
        '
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
        Me.rcsRecordIndex.Location = New System.Drawing.Point(8, 140)
        Me.rcsRecordIndex.Name = "rcsRecordIndex"
        Me.rcsRecordIndex.RecordCount = 0
        Me.rcsRecordIndex.RecordCurrent = 1
        Me.rcsRecordIndex.Size = New System.Drawing.Size(340, 23)
        Me.rcsRecordIndex.TabIndex = 5
        '
        'lblExpression
        '
        Me.lblExpression.Location = New System.Drawing.Point(8, 40)
        Me.lblExpression.Name = "lblExpression"
        Me.lblExpression.Size = New System.Drawing.Size(144, 20)
        Me.lblExpression.TabIndex = 2
        Me.lblExpression.Tag = "@SQL_EXPR"
        Me.lblExpression.Text = "Expression"
        Me.lblExpression.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rtbExpression
        '
        Me.rtbExpression.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbExpression.DetectUrls = False
        Me.rtbExpression.Location = New System.Drawing.Point(160, 40)
        Me.rtbExpression.Name = "rtbExpression"
        Me.rtbExpression.ReadOnly = True
        Me.rtbExpression.Size = New System.Drawing.Size(304, 76)
        Me.rtbExpression.TabIndex = 3
        Me.rtbExpression.Text = ""
        Me.rtbExpression.WordWrap = False
        '
        'cmdAssistExpression
        '
        Me.cmdAssistExpression.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistExpression.Enabled = False
        Me.cmdAssistExpression.Location = New System.Drawing.Point(474, 40)
        Me.cmdAssistExpression.Name = "cmdAssistExpression"
        Me.cmdAssistExpression.Size = New System.Drawing.Size(23, 23)
        Me.cmdAssistExpression.TabIndex = 4
        Me.cmdAssistExpression.Text = "..."
        '
        'FilterBasicManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(504, 174)
        Me.Controls.Add(Me.lblExpression)
        Me.Controls.Add(Me.rtbExpression)
        Me.Controls.Add(Me.cmdAction)
        Me.Controls.Add(Me.rcsRecordIndex)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdAssistExpression)
        Me.MinimumSize = New System.Drawing.Size(512, 208)
        Me.Name = "FilterBasicManager"
        Me.Text = "Filter Manager"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
