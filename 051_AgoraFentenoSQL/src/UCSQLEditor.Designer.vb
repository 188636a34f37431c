<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCSQLEditor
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCSQLEditor))
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Me.EditCtrlcntextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEditCtrlCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditCtrlCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditCtrlPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.RunSQLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditCtrlSetOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.PagingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LookupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.QueryModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SummaryLinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SummaryReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DataLinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DetailReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UDOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowParamsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GermanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FrenchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SpreadCntxtMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSpCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSpSelAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSpDeselAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.OutputToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.XmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetFontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitContainer = New System.Windows.Forms.SplitContainer
        Me.EditCtrl = New System.Windows.Forms.RichTextBox
        Me.FpSpreadOutput = New FarPoint.Win.Spread.FpSpread
        Me.FpSpreadOutput_Sheet = New FarPoint.Win.Spread.SheetView
        Me.StatusBar_UCSQLEditor = New System.Windows.Forms.StatusStrip
        Me.ProcessInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.QueryTime = New System.Windows.Forms.ToolStripStatusLabel
        Me.DisplayTime = New System.Windows.Forms.ToolStripStatusLabel
        Me.RecordCount = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusCharPos = New System.Windows.Forms.ToolStripStatusLabel
        Me.navigateToolbar = New System.Windows.Forms.ToolStrip
        Me.cmPagePrevious = New System.Windows.Forms.ToolStripButton
        Me.cmPageNext = New System.Windows.Forms.ToolStripButton
        Me.cmPageLbl = New System.Windows.Forms.ToolStripLabel
        Me.SaveOutputFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OutputFontDialog = New System.Windows.Forms.FontDialog
        Me.EditCtrlcntextMenu.SuspendLayout()
        Me.SpreadCntxtMenu.SuspendLayout()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        CType(Me.FpSpreadOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpreadOutput_Sheet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusBar_UCSQLEditor.SuspendLayout()
        Me.navigateToolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditCtrlcntextMenu
        '
        Me.EditCtrlcntextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditCtrlCopy, Me.mnuEditCtrlCut, Me.mnuEditCtrlPaste, Me.ClearToolStripMenuItem, Me.ToolStripSeparator1, Me.RunSQLToolStripMenuItem, Me.mnuEditCtrlSetOptions, Me.ShowParamsToolStripMenuItem})
        Me.EditCtrlcntextMenu.Name = "EditCtrlcntextMenu"
        Me.EditCtrlcntextMenu.Size = New System.Drawing.Size(153, 186)
        '
        'mnuEditCtrlCopy
        '
        Me.mnuEditCtrlCopy.Image = My.Resources.Resources.copy
        Me.mnuEditCtrlCopy.Name = "mnuEditCtrlCopy"
        Me.mnuEditCtrlCopy.Size = New System.Drawing.Size(152, 22)
        Me.mnuEditCtrlCopy.Tag = "@&COPY"
        Me.mnuEditCtrlCopy.Text = "Copy"
        '
        'mnuEditCtrlCut
        '
        Me.mnuEditCtrlCut.Image = My.Resources.Resources.cut
        Me.mnuEditCtrlCut.Name = "mnuEditCtrlCut"
        Me.mnuEditCtrlCut.Size = New System.Drawing.Size(152, 22)
        Me.mnuEditCtrlCut.Tag = "@CUT&"
        Me.mnuEditCtrlCut.Text = "Cut"
        '
        'mnuEditCtrlPaste
        '
        Me.mnuEditCtrlPaste.Image = My.Resources.Resources.paste
        Me.mnuEditCtrlPaste.Name = "mnuEditCtrlPaste"
        Me.mnuEditCtrlPaste.Size = New System.Drawing.Size(152, 22)
        Me.mnuEditCtrlPaste.Tag = "@PASTE&"
        Me.mnuEditCtrlPaste.Text = "Paste"
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Image = My.Resources.Resources.delete2
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ClearToolStripMenuItem.Tag = "@CLEAR&"
        Me.ClearToolStripMenuItem.Text = "Clear"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'RunSQLToolStripMenuItem
        '
        Me.RunSQLToolStripMenuItem.Image = My.Resources.Resources.media_play_green
        Me.RunSQLToolStripMenuItem.Name = "RunSQLToolStripMenuItem"
        Me.RunSQLToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.RunSQLToolStripMenuItem.Tag = "@SQL_EXEC_QUERY"
        Me.RunSQLToolStripMenuItem.Text = "Execute Query"
        '
        'mnuEditCtrlSetOptions
        '
        Me.mnuEditCtrlSetOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PagingToolStripMenuItem, Me.LookupToolStripMenuItem, Me.QueryModeToolStripMenuItem, Me.LanguageToolStripMenuItem, Me.UDOToolStripMenuItem})
        Me.mnuEditCtrlSetOptions.Name = "mnuEditCtrlSetOptions"
        Me.mnuEditCtrlSetOptions.Size = New System.Drawing.Size(152, 22)
        Me.mnuEditCtrlSetOptions.Tag = "@OPTIONS_SET"
        Me.mnuEditCtrlSetOptions.Text = "Set Options"
        '
        'PagingToolStripMenuItem
        '
        Me.PagingToolStripMenuItem.Name = "PagingToolStripMenuItem"
        Me.PagingToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.PagingToolStripMenuItem.Tag = "@PAGING_OUTPUT "
        Me.PagingToolStripMenuItem.Text = "Paging"
        '
        'LookupToolStripMenuItem
        '
        Me.LookupToolStripMenuItem.Name = "LookupToolStripMenuItem"
        Me.LookupToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LookupToolStripMenuItem.Tag = "@LOOKUP"
        Me.LookupToolStripMenuItem.Text = "Lookup"
        '
        'QueryModeToolStripMenuItem
        '
        Me.QueryModeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SummaryLinkToolStripMenuItem, Me.SummaryReportToolStripMenuItem, Me.DataLinkToolStripMenuItem, Me.DetailReportToolStripMenuItem, Me.TaskToolStripMenuItem})
        Me.QueryModeToolStripMenuItem.Name = "QueryModeToolStripMenuItem"
        Me.QueryModeToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.QueryModeToolStripMenuItem.Tag = "@QUERY_MODE"
        Me.QueryModeToolStripMenuItem.Text = "Query Mode"
        '
        'SummaryLinkToolStripMenuItem
        '
        Me.SummaryLinkToolStripMenuItem.Name = "SummaryLinkToolStripMenuItem"
        Me.SummaryLinkToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.SummaryLinkToolStripMenuItem.Tag = "@QMOD_SUMLINK"
        Me.SummaryLinkToolStripMenuItem.Text = "Summary Link"
        '
        'SummaryReportToolStripMenuItem
        '
        Me.SummaryReportToolStripMenuItem.Name = "SummaryReportToolStripMenuItem"
        Me.SummaryReportToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.SummaryReportToolStripMenuItem.Tag = "@QMOD_SUMREPT"
        Me.SummaryReportToolStripMenuItem.Text = "Summary Report"
        '
        'DataLinkToolStripMenuItem
        '
        Me.DataLinkToolStripMenuItem.Name = "DataLinkToolStripMenuItem"
        Me.DataLinkToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.DataLinkToolStripMenuItem.Tag = "@QMOD_DATALINK"
        Me.DataLinkToolStripMenuItem.Text = "Data Link"
        '
        'DetailReportToolStripMenuItem
        '
        Me.DetailReportToolStripMenuItem.Name = "DetailReportToolStripMenuItem"
        Me.DetailReportToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.DetailReportToolStripMenuItem.Tag = "@QMOD_DETRPT"
        Me.DetailReportToolStripMenuItem.Text = "Detail Report"
        '
        'TaskToolStripMenuItem
        '
        Me.TaskToolStripMenuItem.Name = "TaskToolStripMenuItem"
        Me.TaskToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.TaskToolStripMenuItem.Tag = "@QMOD_TASK"
        Me.TaskToolStripMenuItem.Text = "Task"
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        Me.LanguageToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LanguageToolStripMenuItem.Tag = "@LANGUAGE"
        Me.LanguageToolStripMenuItem.Text = "Language"
        '
        'UDOToolStripMenuItem
        '
        Me.UDOToolStripMenuItem.Name = "UDOToolStripMenuItem"
        Me.UDOToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.UDOToolStripMenuItem.Text = "UDO"
        '
        'ShowParamsToolStripMenuItem
        '
        Me.ShowParamsToolStripMenuItem.Name = "ShowParamsToolStripMenuItem"
        Me.ShowParamsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ShowParamsToolStripMenuItem.Tag = "@XLBM_PARAMS"
        Me.ShowParamsToolStripMenuItem.Text = "Parameters"
        '
        'EnglishToolStripMenuItem
        '
        Me.EnglishToolStripMenuItem.Name = "EnglishToolStripMenuItem"
        Me.EnglishToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        '
        'GermanToolStripMenuItem
        '
        Me.GermanToolStripMenuItem.Name = "GermanToolStripMenuItem"
        Me.GermanToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        '
        'FrenchToolStripMenuItem
        '
        Me.FrenchToolStripMenuItem.Name = "FrenchToolStripMenuItem"
        Me.FrenchToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        '
        'SpreadCntxtMenu
        '
        Me.SpreadCntxtMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSpCopy, Me.ToolStripSeparator2, Me.mnuSpSelAll, Me.mnuSpDeselAll, Me.ToolStripSeparator3, Me.OutputToolStripMenuItem, Me.SetFontToolStripMenuItem})
        Me.SpreadCntxtMenu.Name = "SpreadCntxtMenu"
        Me.SpreadCntxtMenu.Size = New System.Drawing.Size(130, 126)
        '
        'mnuSpCopy
        '
        Me.mnuSpCopy.Image = My.Resources.Resources.copy
        Me.mnuSpCopy.Name = "mnuSpCopy"
        Me.mnuSpCopy.Size = New System.Drawing.Size(129, 22)
        Me.mnuSpCopy.Tag = "@&COPY"
        Me.mnuSpCopy.Text = "Copy"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(126, 6)
        '
        'mnuSpSelAll
        '
        Me.mnuSpSelAll.Image = CType(resources.GetObject("mnuSpSelAll.Image"), System.Drawing.Image)
        Me.mnuSpSelAll.Name = "mnuSpSelAll"
        Me.mnuSpSelAll.Size = New System.Drawing.Size(129, 22)
        Me.mnuSpSelAll.Tag = "@SELECT_ALL&"
        Me.mnuSpSelAll.Text = "Select All"
        '
        'mnuSpDeselAll
        '
        Me.mnuSpDeselAll.Image = CType(resources.GetObject("mnuSpDeselAll.Image"), System.Drawing.Image)
        Me.mnuSpDeselAll.Name = "mnuSpDeselAll"
        Me.mnuSpDeselAll.Size = New System.Drawing.Size(129, 22)
        Me.mnuSpDeselAll.Tag = "@DESELECT_ALL&"
        Me.mnuSpDeselAll.Text = "Deselect All"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(126, 6)
        '
        'OutputToolStripMenuItem
        '
        Me.OutputToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintToolStripMenuItem, Me.ExcelToolStripMenuItem, Me.XmlToolStripMenuItem})
        Me.OutputToolStripMenuItem.Name = "OutputToolStripMenuItem"
        Me.OutputToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.OutputToolStripMenuItem.Tag = "@OUTPUT&"
        Me.OutputToolStripMenuItem.Text = "Output"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Image = My.Resources.Resources.printer3
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.PrintToolStripMenuItem.Tag = "@MNU_PRINT"
        Me.PrintToolStripMenuItem.Text = "Print"
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = "ExcelToolStripMenuItem"
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ExcelToolStripMenuItem.Tag = "@EXCEL"
        Me.ExcelToolStripMenuItem.Text = "Excel"
        '
        'XmlToolStripMenuItem
        '
        Me.XmlToolStripMenuItem.Name = "XmlToolStripMenuItem"
        Me.XmlToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.XmlToolStripMenuItem.Text = "Xml"
        '
        'SetFontToolStripMenuItem
        '
        Me.SetFontToolStripMenuItem.Name = "SetFontToolStripMenuItem"
        Me.SetFontToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.SetFontToolStripMenuItem.Tag = "@FONTS"
        Me.SetFontToolStripMenuItem.Text = "Fonts"
        '
        'SplitContainer
        '
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer.Name = "SplitContainer"
        Me.SplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.EditCtrl)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.FpSpreadOutput)
        Me.SplitContainer.Size = New System.Drawing.Size(747, 660)
        Me.SplitContainer.SplitterDistance = 343
        Me.SplitContainer.TabIndex = 9
        '
        'EditCtrl
        '
        Me.EditCtrl.ContextMenuStrip = Me.EditCtrlcntextMenu
        Me.EditCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditCtrl.EnableAutoDragDrop = True
        Me.EditCtrl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditCtrl.Location = New System.Drawing.Point(0, 0)
        Me.EditCtrl.Name = "EditCtrl"
        Me.EditCtrl.ShowSelectionMargin = True
        Me.EditCtrl.Size = New System.Drawing.Size(747, 343)
        Me.EditCtrl.TabIndex = 0
        Me.EditCtrl.Text = ""
        '
        'FpSpreadOutput
        '
        Me.FpSpreadOutput.ContextMenuStrip = Me.SpreadCntxtMenu
        Me.FpSpreadOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FpSpreadOutput.Font = New System.Drawing.Font("Lucida Sans Unicode", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FpSpreadOutput.Location = New System.Drawing.Point(0, 0)
        Me.FpSpreadOutput.Name = "FpSpreadOutput"
        Me.FpSpreadOutput.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpreadOutput_Sheet})
        Me.FpSpreadOutput.Size = New System.Drawing.Size(747, 313)
        Me.FpSpreadOutput.TabIndex = 9
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.FpSpreadOutput.TextTipAppearance = TipAppearance1
        '
        'FpSpreadOutput_Sheet
        '
        Me.FpSpreadOutput_Sheet.Reset()
        Me.FpSpreadOutput_Sheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.FpSpreadOutput_Sheet.ColumnCount = 10
        Me.FpSpreadOutput_Sheet.RowCount = 1
        Me.FpSpreadOutput_Sheet.SheetName = "Sheet1"
        Me.FpSpreadOutput_Sheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'StatusBar_UCSQLEditor
        '
        Me.StatusBar_UCSQLEditor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProcessInfo, Me.QueryTime, Me.DisplayTime, Me.RecordCount, Me.ToolStripStatusCharPos})
        Me.StatusBar_UCSQLEditor.Location = New System.Drawing.Point(0, 685)
        Me.StatusBar_UCSQLEditor.Name = "StatusBar_UCSQLEditor"
        Me.StatusBar_UCSQLEditor.Size = New System.Drawing.Size(747, 22)
        Me.StatusBar_UCSQLEditor.TabIndex = 10
        '
        'ProcessInfo
        '
        Me.ProcessInfo.AutoSize = False
        Me.ProcessInfo.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.ProcessInfo.Name = "ProcessInfo"
        Me.ProcessInfo.Size = New System.Drawing.Size(200, 17)
        Me.ProcessInfo.Tag = "@READY"
        Me.ProcessInfo.Text = "Ready"
        Me.ProcessInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'QueryTime
        '
        Me.QueryTime.AutoSize = False
        Me.QueryTime.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.QueryTime.Name = "QueryTime"
        Me.QueryTime.Size = New System.Drawing.Size(110, 17)
        '
        'DisplayTime
        '
        Me.DisplayTime.AutoSize = False
        Me.DisplayTime.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.DisplayTime.Name = "DisplayTime"
        Me.DisplayTime.Size = New System.Drawing.Size(115, 17)
        '
        'RecordCount
        '
        Me.RecordCount.AutoSize = False
        Me.RecordCount.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.RecordCount.Name = "RecordCount"
        Me.RecordCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RecordCount.Size = New System.Drawing.Size(111, 17)
        Me.RecordCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusCharPos
        '
        Me.ToolStripStatusCharPos.Name = "ToolStripStatusCharPos"
        Me.ToolStripStatusCharPos.Size = New System.Drawing.Size(59, 17)
        Me.ToolStripStatusCharPos.Text = "Char Pos 0"
        Me.ToolStripStatusCharPos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'navigateToolbar
        '
        Me.navigateToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmPagePrevious, Me.cmPageNext, Me.cmPageLbl})
        Me.navigateToolbar.Location = New System.Drawing.Point(0, 0)
        Me.navigateToolbar.Name = "navigateToolbar"
        Me.navigateToolbar.Size = New System.Drawing.Size(747, 25)
        Me.navigateToolbar.TabIndex = 11
        Me.navigateToolbar.Text = "ToolStrip1"
        '
        'cmPagePrevious
        '
        Me.cmPagePrevious.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmPagePrevious.Image = CType(resources.GetObject("cmPagePrevious.Image"), System.Drawing.Image)
        Me.cmPagePrevious.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmPagePrevious.Name = "cmPagePrevious"
        Me.cmPagePrevious.Size = New System.Drawing.Size(23, 22)
        Me.cmPagePrevious.Tag = "@PREVIOUS"
        Me.cmPagePrevious.Text = "@PREVIOUS"
        '
        'cmPageNext
        '
        Me.cmPageNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmPageNext.Image = CType(resources.GetObject("cmPageNext.Image"), System.Drawing.Image)
        Me.cmPageNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmPageNext.Name = "cmPageNext"
        Me.cmPageNext.Size = New System.Drawing.Size(23, 22)
        Me.cmPageNext.Tag = "@NEXT"
        Me.cmPageNext.Text = "@NEXT"
        '
        'cmPageLbl
        '
        Me.cmPageLbl.Name = "cmPageLbl"
        Me.cmPageLbl.Size = New System.Drawing.Size(80, 22)
        Me.cmPageLbl.Text = "ToolStripLabel1"
        '
        'UCSQLEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.StatusBar_UCSQLEditor)
        Me.Controls.Add(Me.navigateToolbar)
        Me.Name = "UCSQLEditor"
        Me.Size = New System.Drawing.Size(747, 707)
        Me.EditCtrlcntextMenu.ResumeLayout(False)
        Me.SpreadCntxtMenu.ResumeLayout(False)
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.ResumeLayout(False)
        CType(Me.FpSpreadOutput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpreadOutput_Sheet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusBar_UCSQLEditor.ResumeLayout(False)
        Me.StatusBar_UCSQLEditor.PerformLayout()
        Me.navigateToolbar.ResumeLayout(False)
        Me.navigateToolbar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EditCtrlcntextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEditCtrlCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditCtrlCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditCtrlPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditCtrlSetOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpreadCntxtMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSpCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSpSelAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpDeselAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents FpSpreadOutput As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpreadOutput_Sheet As FarPoint.Win.Spread.SheetView
    Friend WithEvents StatusBar_UCSQLEditor As System.Windows.Forms.StatusStrip
    Friend WithEvents ProcessInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents QueryTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DisplayTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RecordCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents navigateToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents cmPagePrevious As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmPageNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmPageLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents RunSQLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditCtrl As System.Windows.Forms.RichTextBox
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveOutputFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PagingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LookupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QueryModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryLinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataLinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TaskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnglishToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GermanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrenchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UDOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusCharPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SetFontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputFontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents ShowParamsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
