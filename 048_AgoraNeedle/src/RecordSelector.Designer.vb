Option Strict On
Option Explicit On

Partial Public Class RecordSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents tbnRecordCurrent As TextBoxNumeric
    Friend WithEvents lblRecord As System.Windows.Forms.Label
    Friend WithEvents cmdAssistFirst As System.Windows.Forms.Button
    Friend WithEvents cmdAssistPrevious As System.Windows.Forms.Button
    Friend WithEvents cmdAssistNext As System.Windows.Forms.Button
    Friend WithEvents cmdAssistLast As System.Windows.Forms.Button
    Friend WithEvents lblRecordCount As System.Windows.Forms.Label
    Friend WithEvents cmdAssistNew As System.Windows.Forms.Button
    Friend WithEvents txtRecordNew As System.Windows.Forms.TextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdAssistSave As System.Windows.Forms.Button
    Friend WithEvents cmdAssistDelete As System.Windows.Forms.Button
    Friend WithEvents cmdAssistGoto As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RecordSelector))
        Me.cmdAssistFirst = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdAssistPrevious = New System.Windows.Forms.Button
        Me.cmdAssistNext = New System.Windows.Forms.Button
        Me.cmdAssistLast = New System.Windows.Forms.Button
        Me.cmdAssistNew = New System.Windows.Forms.Button
        Me.lblRecordCount = New System.Windows.Forms.Label
        Me.lblRecord = New System.Windows.Forms.Label
        Me.txtRecordNew = New System.Windows.Forms.TextBox
        Me.cmdAssistSave = New System.Windows.Forms.Button
        Me.cmdAssistDelete = New System.Windows.Forms.Button
        Me.cmdAssistGoto = New System.Windows.Forms.Button
        Me.tbnRecordCurrent = New TextBoxNumeric
        Me.SuspendLayout()
        '
        'cmdAssistFirst
        '
        Me.cmdAssistFirst.ImageIndex = 0
        Me.cmdAssistFirst.ImageList = Me.ImageList1
        Me.cmdAssistFirst.Location = New System.Drawing.Point(56, 0)
        Me.cmdAssistFirst.Name = "cmdAssistFirst"
        Me.cmdAssistFirst.Size = New System.Drawing.Size(24, 23)
        Me.cmdAssistFirst.TabIndex = 1
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        '
        'cmdAssistPrevious
        '
        Me.cmdAssistPrevious.ImageIndex = 1
        Me.cmdAssistPrevious.ImageList = Me.ImageList1
        Me.cmdAssistPrevious.Location = New System.Drawing.Point(80, 0)
        Me.cmdAssistPrevious.Name = "cmdAssistPrevious"
        Me.cmdAssistPrevious.Size = New System.Drawing.Size(24, 23)
        Me.cmdAssistPrevious.TabIndex = 2
        '
        'cmdAssistNext
        '
        Me.cmdAssistNext.ImageIndex = 2
        Me.cmdAssistNext.ImageList = Me.ImageList1
        Me.cmdAssistNext.Location = New System.Drawing.Point(256, 0)
        Me.cmdAssistNext.Name = "cmdAssistNext"
        Me.cmdAssistNext.Size = New System.Drawing.Size(24, 23)
        Me.cmdAssistNext.TabIndex = 6
        '
        'cmdAssistLast
        '
        Me.cmdAssistLast.ImageIndex = 3
        Me.cmdAssistLast.ImageList = Me.ImageList1
        Me.cmdAssistLast.Location = New System.Drawing.Point(280, 0)
        Me.cmdAssistLast.Name = "cmdAssistLast"
        Me.cmdAssistLast.Size = New System.Drawing.Size(24, 23)
        Me.cmdAssistLast.TabIndex = 7
        '
        'cmdAssistNew
        '
        Me.cmdAssistNew.ImageIndex = 4
        Me.cmdAssistNew.ImageList = Me.ImageList1
        Me.cmdAssistNew.Location = New System.Drawing.Point(304, 0)
        Me.cmdAssistNew.Name = "cmdAssistNew"
        Me.cmdAssistNew.Size = New System.Drawing.Size(24, 23)
        Me.cmdAssistNew.TabIndex = 8
        '
        'lblRecordCount
        '
        Me.lblRecordCount.Location = New System.Drawing.Point(376, 0)
        Me.lblRecordCount.Name = "lblRecordCount"
        Me.lblRecordCount.Size = New System.Drawing.Size(88, 23)
        Me.lblRecordCount.TabIndex = 11
        Me.lblRecordCount.Tag = ""
        Me.lblRecordCount.Text = "of 0"
        Me.lblRecordCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRecord
        '
        Me.lblRecord.Location = New System.Drawing.Point(0, 0)
        Me.lblRecord.Name = "lblRecord"
        Me.lblRecord.Size = New System.Drawing.Size(56, 23)
        Me.lblRecord.TabIndex = 0
        Me.lblRecord.Tag = "@RECORD"
        Me.lblRecord.Text = "Record"
        Me.lblRecord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtRecordNew
        '
        Me.txtRecordNew.BackColor = System.Drawing.SystemColors.Window
        Me.txtRecordNew.Location = New System.Drawing.Point(105, 28)
        Me.txtRecordNew.Name = "txtRecordNew"
        Me.txtRecordNew.ReadOnly = True
        Me.txtRecordNew.Size = New System.Drawing.Size(125, 20)
        Me.txtRecordNew.TabIndex = 4
        Me.txtRecordNew.Tag = "@NEW"
        Me.txtRecordNew.Text = "New"
        '
        'cmdAssistSave
        '
        Me.cmdAssistSave.ImageIndex = 6
        Me.cmdAssistSave.ImageList = Me.ImageList1
        Me.cmdAssistSave.Location = New System.Drawing.Point(328, 0)
        Me.cmdAssistSave.Name = "cmdAssistSave"
        Me.cmdAssistSave.Size = New System.Drawing.Size(24, 23)
        Me.cmdAssistSave.TabIndex = 9
        '
        'cmdAssistDelete
        '
        Me.cmdAssistDelete.ImageIndex = 5
        Me.cmdAssistDelete.ImageList = Me.ImageList1
        Me.cmdAssistDelete.Location = New System.Drawing.Point(352, 0)
        Me.cmdAssistDelete.Name = "cmdAssistDelete"
        Me.cmdAssistDelete.Size = New System.Drawing.Size(24, 23)
        Me.cmdAssistDelete.TabIndex = 10
        '
        'cmdAssistGoto
        '
        Me.cmdAssistGoto.Location = New System.Drawing.Point(232, 0)
        Me.cmdAssistGoto.Name = "cmdAssistGoto"
        Me.cmdAssistGoto.Size = New System.Drawing.Size(24, 23)
        Me.cmdAssistGoto.TabIndex = 5
        Me.cmdAssistGoto.Text = "..."
        '
        'tbnRecordCurrent
        '
        Me.tbnRecordCurrent.Location = New System.Drawing.Point(105, 2)
        Me.tbnRecordCurrent.MaximumValue = 10000
        Me.tbnRecordCurrent.Name = "tbnRecordCurrent"
        Me.tbnRecordCurrent.Size = New System.Drawing.Size(125, 20)
        Me.tbnRecordCurrent.TabIndex = 3
        '
        'RecordSelector
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.tbnRecordCurrent)
        Me.Controls.Add(Me.cmdAssistGoto)
        Me.Controls.Add(Me.cmdAssistDelete)
        Me.Controls.Add(Me.cmdAssistSave)
        Me.Controls.Add(Me.lblRecordCount)
        Me.Controls.Add(Me.lblRecord)
        Me.Controls.Add(Me.cmdAssistPrevious)
        Me.Controls.Add(Me.cmdAssistFirst)
        Me.Controls.Add(Me.cmdAssistNext)
        Me.Controls.Add(Me.cmdAssistLast)
        Me.Controls.Add(Me.cmdAssistNew)
        Me.Controls.Add(Me.txtRecordNew)
        Me.Name = "RecordSelector"
        Me.Size = New System.Drawing.Size(464, 64)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
