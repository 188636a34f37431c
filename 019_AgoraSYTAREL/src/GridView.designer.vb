<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GridView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GridView))
        Dim FpTipAppearance2 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Me.tsMain = New System.Windows.Forms.ToolStrip
        Me.tsbEdit = New System.Windows.Forms.ToolStripButton
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton
        Me.tsbViewFile = New System.Windows.Forms.ToolStripButton
        Me.tsbPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbDispatchViaFileSystem = New System.Windows.Forms.ToolStripButton
        Me.tsbDispatchViaEmail = New System.Windows.Forms.ToolStripButton
        Me.tsbReminders = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbAutosize = New System.Windows.Forms.ToolStripButton
        Me.tsbSelectAllColumns = New System.Windows.Forms.ToolStripButton
        Me.tsbSelectColumns = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbHelp = New System.Windows.Forms.ToolStripButton
        Me.tsbClose = New System.Windows.Forms.ToolStripButton
        Me.tvBudgetItem = New Agora.Needle.NeedleTreeView
        Me.fps = New FarPoint.Win.Spread.FpSpread
        Me.fpsSheet1 = New FarPoint.Win.Spread.SheetView
        Me.tsMain.SuspendLayout()
        CType(Me.fps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpsSheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbEdit, Me.tsbDelete, Me.tsbViewFile, Me.tsbPrint, Me.ToolStripSeparator2, Me.tsbDispatchViaFileSystem, Me.tsbDispatchViaEmail, Me.tsbReminders, Me.ToolStripSeparator3, Me.tsbAutosize, Me.tsbSelectAllColumns, Me.tsbSelectColumns, Me.ToolStripSeparator1, Me.tsbHelp, Me.tsbClose})
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(590, 25)
        Me.tsMain.TabIndex = 0
        Me.tsMain.Text = "ToolStrip1"
        '
        'tsbEdit
        '
        Me.tsbEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbEdit.Image = CType(resources.GetObject("tsbEdit.Image"), System.Drawing.Image)
        Me.tsbEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEdit.Name = "tsbEdit"
        Me.tsbEdit.Size = New System.Drawing.Size(23, 22)
        Me.tsbEdit.Tag = "@EDIT&"
        Me.tsbEdit.Text = "&Edit"
        '
        'tsbDelete
        '
        Me.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDelete.Image = CType(resources.GetObject("tsbDelete.Image"), System.Drawing.Image)
        Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Size = New System.Drawing.Size(23, 22)
        Me.tsbDelete.Tag = "@DELETE&"
        Me.tsbDelete.Text = "Delete"
        '
        'tsbViewFile
        '
        Me.tsbViewFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbViewFile.Image = CType(resources.GetObject("tsbViewFile.Image"), System.Drawing.Image)
        Me.tsbViewFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbViewFile.Name = "tsbViewFile"
        Me.tsbViewFile.Size = New System.Drawing.Size(23, 22)
        Me.tsbViewFile.Tag = "@BGT_VIEWFILE &V"
        Me.tsbViewFile.Text = "&View File"
        '
        'tsbPrint
        '
        Me.tsbPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPrint.Image = CType(resources.GetObject("tsbPrint.Image"), System.Drawing.Image)
        Me.tsbPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrint.Name = "tsbPrint"
        Me.tsbPrint.Size = New System.Drawing.Size(23, 22)
        Me.tsbPrint.Tag = "@BGT_PRINT&"
        Me.tsbPrint.Text = "&Print"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbDispatchViaFileSystem
        '
        Me.tsbDispatchViaFileSystem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDispatchViaFileSystem.Image = CType(resources.GetObject("tsbDispatchViaFileSystem.Image"), System.Drawing.Image)
        Me.tsbDispatchViaFileSystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDispatchViaFileSystem.Name = "tsbDispatchViaFileSystem"
        Me.tsbDispatchViaFileSystem.Size = New System.Drawing.Size(23, 22)
        Me.tsbDispatchViaFileSystem.Tag = "@BGT_FSDESPATCH &F"
        Me.tsbDispatchViaFileSystem.Text = "Dispatch to &File System"
        '
        'tsbDispatchViaEmail
        '
        Me.tsbDispatchViaEmail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDispatchViaEmail.Image = CType(resources.GetObject("tsbDispatchViaEmail.Image"), System.Drawing.Image)
        Me.tsbDispatchViaEmail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDispatchViaEmail.Name = "tsbDispatchViaEmail"
        Me.tsbDispatchViaEmail.Size = New System.Drawing.Size(23, 22)
        Me.tsbDispatchViaEmail.Tag = "@BGT_EMDISPATCH &E"
        Me.tsbDispatchViaEmail.Text = "Dispatch by &Email"
        '
        'tsbReminders
        '
        Me.tsbReminders.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbReminders.Image = CType(resources.GetObject("tsbReminders.Image"), System.Drawing.Image)
        Me.tsbReminders.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbReminders.Name = "tsbReminders"
        Me.tsbReminders.Size = New System.Drawing.Size(23, 22)
        Me.tsbReminders.Tag = "@BGT_REMIND&"
        Me.tsbReminders.Text = "&Reminders"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbAutosize
        '
        Me.tsbAutosize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAutosize.Image = CType(resources.GetObject("tsbAutosize.Image"), System.Drawing.Image)
        Me.tsbAutosize.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAutosize.Name = "tsbAutosize"
        Me.tsbAutosize.Size = New System.Drawing.Size(23, 22)
        Me.tsbAutosize.Tag = "@BGT_AUTO_SIZE &U"
        Me.tsbAutosize.Text = "A&uto size columns"
        '
        'tsbSelectAllColumns
        '
        Me.tsbSelectAllColumns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSelectAllColumns.Image = CType(resources.GetObject("tsbSelectAllColumns.Image"), System.Drawing.Image)
        Me.tsbSelectAllColumns.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSelectAllColumns.Name = "tsbSelectAllColumns"
        Me.tsbSelectAllColumns.Size = New System.Drawing.Size(23, 22)
        Me.tsbSelectAllColumns.Tag = "@SELECT_ALL&"
        Me.tsbSelectAllColumns.Text = "&Select All"
        '
        'tsbSelectColumns
        '
        Me.tsbSelectColumns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSelectColumns.Image = CType(resources.GetObject("tsbSelectColumns.Image"), System.Drawing.Image)
        Me.tsbSelectColumns.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSelectColumns.Name = "tsbSelectColumns"
        Me.tsbSelectColumns.Size = New System.Drawing.Size(23, 22)
        Me.tsbSelectColumns.Tag = "@SELECT_COL&"
        Me.tsbSelectColumns.Text = "Select &column"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbHelp
        '
        Me.tsbHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbHelp.Image = CType(resources.GetObject("tsbHelp.Image"), System.Drawing.Image)
        Me.tsbHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbHelp.Name = "tsbHelp"
        Me.tsbHelp.Size = New System.Drawing.Size(23, 22)
        Me.tsbHelp.Tag = "@HELP&"
        Me.tsbHelp.Text = "&Help"
        '
        'tsbClose
        '
        Me.tsbClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbClose.Image = CType(resources.GetObject("tsbClose.Image"), System.Drawing.Image)
        Me.tsbClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClose.Name = "tsbClose"
        Me.tsbClose.Size = New System.Drawing.Size(23, 22)
        Me.tsbClose.Tag = "@CLOSE&"
        Me.tsbClose.Text = "&Close"
        '
        'tvBudgetItem
        '
        Me.tvBudgetItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvBudgetItem.Location = New System.Drawing.Point(-3000, -3000)
        Me.tvBudgetItem.Name = "tvBudgetItem"
        Me.tvBudgetItem.ShowNodeToolTips = True
        Me.tvBudgetItem.Size = New System.Drawing.Size(516, 280)
        Me.tvBudgetItem.TabIndex = 24
        '
        'fps
        '
        Me.fps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fps.Location = New System.Drawing.Point(0, 25)
        Me.fps.Name = "fps"
        Me.fps.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpsSheet1})
        Me.fps.Size = New System.Drawing.Size(590, 268)
        Me.fps.TabIndex = 1
        FpTipAppearance2.BackColor = System.Drawing.SystemColors.Info
        FpTipAppearance2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        FpTipAppearance2.ForeColor = System.Drawing.SystemColors.InfoText
        Me.fps.TextTipAppearance = FpTipAppearance2
        '
        'fpsSheet1
        '
        Me.fpsSheet1.Reset()
        Me.fpsSheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpsSheet1.SheetName = "Sheet1"
        Me.fpsSheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'GridView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(590, 293)
        Me.Controls.Add(Me.fps)
        Me.Controls.Add(Me.tvBudgetItem)
        Me.Controls.Add(Me.tsMain)
        Me.MinimumSize = New System.Drawing.Size(562, 291)
        Me.Name = "GridView"
        Me.Tag = "@BGT_GRIDVIEW"
        Me.Text = "Grid View"
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        CType(Me.fps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpsSheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbViewFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDispatchViaEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDispatchViaFileSystem As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbReminders As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAutosize As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSelectAllColumns As System.Windows.Forms.ToolStripButton
    Friend WithEvents tvBudgetItem As Agora.Needle.NeedleTreeView
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbSelectColumns As System.Windows.Forms.ToolStripButton
    Friend WithEvents fps As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpsSheet1 As FarPoint.Win.Spread.SheetView
End Class
