Namespace Sample2
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSample6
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wnSample6))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("TEST1")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Test2")
        Me.cmConvertQueryToGerman = New System.Windows.Forms.Button
        Me.cmConvertQueryToNeutral = New System.Windows.Forms.Button
        Me.cmLanguageSetEnglish = New System.Windows.Forms.Button
        Me.CmLanguageSetGerman = New System.Windows.Forms.Button
        Me.MainMenu = New System.Windows.Forms.MenuStrip
        Me.ParentBarFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileNewQuery = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.ParentBarEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditClear = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditFind = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditFindNext = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ParentBarOutput = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOutputPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOutputXL = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOutputXml = New System.Windows.Forms.ToolStripMenuItem
        Me.ParentBarTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsSQLDebug = New System.Windows.Forms.ToolStripMenuItem
        Me.RunSQLStatementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ParentBarHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolBar = New System.Windows.Forms.ToolStrip
        Me.ToolFileNewQuery = New System.Windows.Forms.ToolStripButton
        Me.ToolFileOpen = New System.Windows.Forms.ToolStripButton
        Me.ToolFileSave = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolViewRunSQL = New System.Windows.Forms.ToolStripButton
        Me.ToolViewRefresh = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolQueryMode = New System.Windows.Forms.ToolStripSplitButton
        Me.mnuViewQModeAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeSummLink = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeSummRpt = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeDataLink = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeDetRpt = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeIncHidTables = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeTask = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolEditUndo = New System.Windows.Forms.ToolStripButton
        Me.ToolEditRedo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolEditFind = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolOutputPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolViewLookupList = New System.Windows.Forms.ToolStripButton
        Me.ToolSQLDebug = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolEditClear = New System.Windows.Forms.ToolStripButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmTest = New System.Windows.Forms.Button
        Me.cmsContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DisplayLookupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.QueryModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SummaryLinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SummaryReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DataLinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DetailReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HiddenTablesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HideCodePath = New System.Windows.Forms.ToolStripMenuItem
        Me.viewClassicQuery = New System.Windows.Forms.ToolStripMenuItem
        Me.lbMovementGroup = New System.Windows.Forms.Label
        Me.ckDataAccessGroup = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ucFentenoUpdates = New Agora.CommonUI.FentenoUpdatesControl
        Me.MainMenu.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.cmsContextMenu.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmConvertQueryToGerman
        '
        Me.cmConvertQueryToGerman.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmConvertQueryToGerman.Location = New System.Drawing.Point(21, 231)
        Me.cmConvertQueryToGerman.Name = "cmConvertQueryToGerman"
        Me.cmConvertQueryToGerman.Size = New System.Drawing.Size(304, 32)
        Me.cmConvertQueryToGerman.TabIndex = 27
        Me.cmConvertQueryToGerman.Text = "Convert Query From Language Neutral to German"
        '
        'cmConvertQueryToNeutral
        '
        Me.cmConvertQueryToNeutral.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmConvertQueryToNeutral.Location = New System.Drawing.Point(21, 191)
        Me.cmConvertQueryToNeutral.Name = "cmConvertQueryToNeutral"
        Me.cmConvertQueryToNeutral.Size = New System.Drawing.Size(304, 32)
        Me.cmConvertQueryToNeutral.TabIndex = 26
        Me.cmConvertQueryToNeutral.Text = "Convert Query from German to Language Neutral State"
        '
        'cmLanguageSetEnglish
        '
        Me.cmLanguageSetEnglish.Location = New System.Drawing.Point(21, 143)
        Me.cmLanguageSetEnglish.Name = "cmLanguageSetEnglish"
        Me.cmLanguageSetEnglish.Size = New System.Drawing.Size(304, 32)
        Me.cmLanguageSetEnglish.TabIndex = 29
        Me.cmLanguageSetEnglish.Text = "Set the curren session language to ENGLISH"
        '
        'CmLanguageSetGerman
        '
        Me.CmLanguageSetGerman.Location = New System.Drawing.Point(21, 95)
        Me.CmLanguageSetGerman.Name = "CmLanguageSetGerman"
        Me.CmLanguageSetGerman.Size = New System.Drawing.Size(304, 32)
        Me.CmLanguageSetGerman.TabIndex = 28
        Me.CmLanguageSetGerman.Text = "Set the current session language to GERMAN"
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParentBarFile, Me.ParentBarEdit, Me.ParentBarOutput, Me.ParentBarTools, Me.ParentBarHelp})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(677, 24)
        Me.MainMenu.TabIndex = 31
        Me.MainMenu.Text = "MenuStrip1"
        '
        'ParentBarFile
        '
        Me.ParentBarFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNewQuery, Me.mnuFileOpen, Me.toolStripSeparator, Me.mnuFileSave, Me.mnuFileSaveAs, Me.toolStripSeparator1, Me.mnuFileExit})
        Me.ParentBarFile.Name = "ParentBarFile"
        Me.ParentBarFile.Size = New System.Drawing.Size(35, 20)
        Me.ParentBarFile.Tag = "@FILE&"
        Me.ParentBarFile.Text = "&File"
        '
        'mnuFileNewQuery
        '
        Me.mnuFileNewQuery.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileNewQuery.Name = "mnuFileNewQuery"
        Me.mnuFileNewQuery.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFileNewQuery.Size = New System.Drawing.Size(140, 22)
        Me.mnuFileNewQuery.Tag = "@NEW&"
        Me.mnuFileNewQuery.Text = "New"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Image = CType(resources.GetObject("mnuFileOpen.Image"), System.Drawing.Image)
        Me.mnuFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(140, 22)
        Me.mnuFileOpen.Tag = "@OPEN&"
        Me.mnuFileOpen.Text = "&Open"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(137, 6)
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Image = CType(resources.GetObject("mnuFileSave.Image"), System.Drawing.Image)
        Me.mnuFileSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSave.Size = New System.Drawing.Size(140, 22)
        Me.mnuFileSave.Tag = "@SAVE&"
        Me.mnuFileSave.Text = "&Save"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Name = "mnuFileSaveAs"
        Me.mnuFileSaveAs.Size = New System.Drawing.Size(140, 22)
        Me.mnuFileSaveAs.Tag = "@SAVE_AS &A"
        Me.mnuFileSaveAs.Text = "Save &As"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(137, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(140, 22)
        Me.mnuFileExit.Tag = "@EXIT&"
        Me.mnuFileExit.Text = "E&xit"
        '
        'ParentBarEdit
        '
        Me.ParentBarEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditClear, Me.toolStripSeparator4, Me.mnuEditFind, Me.mnuEditFindNext, Me.toolStripSeparator3, Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem})
        Me.ParentBarEdit.Name = "ParentBarEdit"
        Me.ParentBarEdit.ShortcutKeyDisplayString = "d"
        Me.ParentBarEdit.Size = New System.Drawing.Size(37, 20)
        Me.ParentBarEdit.Tag = "@EDIT&"
        Me.ParentBarEdit.Text = "&Edit"
        '
        'mnuEditClear
        '
        Me.mnuEditClear.Image = CType(resources.GetObject("mnuEditClear.Image"), System.Drawing.Image)
        Me.mnuEditClear.Name = "mnuEditClear"
        Me.mnuEditClear.Size = New System.Drawing.Size(137, 22)
        Me.mnuEditClear.Tag = "@CLEAR& &r"
        Me.mnuEditClear.Text = "&Clear"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        Me.toolStripSeparator4.Size = New System.Drawing.Size(134, 6)
        '
        'mnuEditFind
        '
        Me.mnuEditFind.Image = CType(resources.GetObject("mnuEditFind.Image"), System.Drawing.Image)
        Me.mnuEditFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuEditFind.Name = "mnuEditFind"
        Me.mnuEditFind.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuEditFind.Size = New System.Drawing.Size(137, 22)
        Me.mnuEditFind.Tag = "@FIND&"
        Me.mnuEditFind.Text = "&Find"
        '
        'mnuEditFindNext
        '
        Me.mnuEditFindNext.Image = CType(resources.GetObject("mnuEditFindNext.Image"), System.Drawing.Image)
        Me.mnuEditFindNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuEditFindNext.Name = "mnuEditFindNext"
        Me.mnuEditFindNext.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.mnuEditFindNext.ShowShortcutKeys = False
        Me.mnuEditFindNext.Size = New System.Drawing.Size(137, 22)
        Me.mnuEditFindNext.Text = "Find &Next"
        Me.mnuEditFindNext.Visible = False
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(134, 6)
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Image = CType(resources.GetObject("UndoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.UndoToolStripMenuItem.Tag = "@UNDO &U"
        Me.UndoToolStripMenuItem.Text = "&Undo"
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Image = CType(resources.GetObject("RedoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.RedoToolStripMenuItem.Tag = "@REDO &R"
        Me.RedoToolStripMenuItem.Text = "&Redo"
        '
        'ParentBarOutput
        '
        Me.ParentBarOutput.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOutputPrint, Me.mnuOutputXL, Me.mnuOutputXml})
        Me.ParentBarOutput.Name = "ParentBarOutput"
        Me.ParentBarOutput.Size = New System.Drawing.Size(53, 20)
        Me.ParentBarOutput.Tag = "@OUTPUT&"
        Me.ParentBarOutput.Text = "Output"
        '
        'mnuOutputPrint
        '
        Me.mnuOutputPrint.Image = CType(resources.GetObject("mnuOutputPrint.Image"), System.Drawing.Image)
        Me.mnuOutputPrint.Name = "mnuOutputPrint"
        Me.mnuOutputPrint.Size = New System.Drawing.Size(99, 22)
        Me.mnuOutputPrint.Tag = "@PRINT&"
        Me.mnuOutputPrint.Text = "&Print"
        '
        'mnuOutputXL
        '
        Me.mnuOutputXL.Name = "mnuOutputXL"
        Me.mnuOutputXL.Size = New System.Drawing.Size(99, 22)
        Me.mnuOutputXL.Tag = "@EXCEL &E"
        Me.mnuOutputXL.Text = "&Excel"
        '
        'mnuOutputXml
        '
        Me.mnuOutputXml.Name = "mnuOutputXml"
        Me.mnuOutputXml.Size = New System.Drawing.Size(99, 22)
        Me.mnuOutputXml.Text = "&XML"
        '
        'ParentBarTools
        '
        Me.ParentBarTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsSQLDebug, Me.RunSQLStatementToolStripMenuItem})
        Me.ParentBarTools.Name = "ParentBarTools"
        Me.ParentBarTools.Size = New System.Drawing.Size(44, 20)
        Me.ParentBarTools.Tag = "@TOOLS&"
        Me.ParentBarTools.Text = "&Tools"
        '
        'mnuToolsSQLDebug
        '
        Me.mnuToolsSQLDebug.Image = CType(resources.GetObject("mnuToolsSQLDebug.Image"), System.Drawing.Image)
        Me.mnuToolsSQLDebug.Name = "mnuToolsSQLDebug"
        Me.mnuToolsSQLDebug.Size = New System.Drawing.Size(187, 22)
        Me.mnuToolsSQLDebug.Text = "&SQL Debug Window"
        '
        'RunSQLStatementToolStripMenuItem
        '
        Me.RunSQLStatementToolStripMenuItem.Image = CType(resources.GetObject("RunSQLStatementToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RunSQLStatementToolStripMenuItem.Name = "RunSQLStatementToolStripMenuItem"
        Me.RunSQLStatementToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.RunSQLStatementToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.RunSQLStatementToolStripMenuItem.Tag = "@SQL_TOOL_B8"
        Me.RunSQLStatementToolStripMenuItem.Text = "&Run SQL Statement"
        '
        'ParentBarHelp
        '
        Me.ParentBarHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.toolStripSeparator5, Me.mnuHelpAbout})
        Me.ParentBarHelp.Name = "ParentBarHelp"
        Me.ParentBarHelp.Size = New System.Drawing.Size(40, 20)
        Me.ParentBarHelp.Tag = "@MNU_HELP"
        Me.ParentBarHelp.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Enabled = False
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.ContentsToolStripMenuItem.Tag = "@MNU_CONTENTS"
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(115, 6)
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(118, 22)
        Me.mnuHelpAbout.Tag = "@BGT_ABOUT&"
        Me.mnuHelpAbout.Text = "&About..."
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolFileNewQuery, Me.ToolFileOpen, Me.ToolFileSave, Me.ToolStripSeparator6, Me.ToolViewRunSQL, Me.ToolViewRefresh, Me.ToolStripSeparator7, Me.ToolQueryMode, Me.ToolEditUndo, Me.ToolEditRedo, Me.ToolStripSeparator8, Me.ToolEditFind, Me.ToolStripSeparator9, Me.ToolOutputPrint, Me.ToolViewLookupList, Me.ToolSQLDebug, Me.ToolStripSeparator10, Me.ToolEditClear})
        Me.ToolBar.Location = New System.Drawing.Point(0, 24)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(677, 25)
        Me.ToolBar.TabIndex = 32
        Me.ToolBar.Text = "Toolbar"
        '
        'ToolFileNewQuery
        '
        Me.ToolFileNewQuery.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolFileNewQuery.Image = CType(resources.GetObject("ToolFileNewQuery.Image"), System.Drawing.Image)
        Me.ToolFileNewQuery.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolFileNewQuery.Name = "ToolFileNewQuery"
        Me.ToolFileNewQuery.Size = New System.Drawing.Size(23, 22)
        Me.ToolFileNewQuery.Tag = "@NEW&"
        Me.ToolFileNewQuery.Text = "New Query"
        '
        'ToolFileOpen
        '
        Me.ToolFileOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolFileOpen.Image = CType(resources.GetObject("ToolFileOpen.Image"), System.Drawing.Image)
        Me.ToolFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolFileOpen.Name = "ToolFileOpen"
        Me.ToolFileOpen.Size = New System.Drawing.Size(23, 22)
        Me.ToolFileOpen.Tag = "@OPEN&"
        Me.ToolFileOpen.Text = "Open"
        '
        'ToolFileSave
        '
        Me.ToolFileSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolFileSave.Image = CType(resources.GetObject("ToolFileSave.Image"), System.Drawing.Image)
        Me.ToolFileSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolFileSave.Name = "ToolFileSave"
        Me.ToolFileSave.Size = New System.Drawing.Size(23, 22)
        Me.ToolFileSave.Tag = "@SAVE&"
        Me.ToolFileSave.Text = "Save"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolViewRunSQL
        '
        Me.ToolViewRunSQL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolViewRunSQL.Image = CType(resources.GetObject("ToolViewRunSQL.Image"), System.Drawing.Image)
        Me.ToolViewRunSQL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolViewRunSQL.Name = "ToolViewRunSQL"
        Me.ToolViewRunSQL.Size = New System.Drawing.Size(23, 22)
        Me.ToolViewRunSQL.Tag = "@SQL_TOOL_B8"
        Me.ToolViewRunSQL.Text = "Run"
        Me.ToolViewRunSQL.ToolTipText = "Run SQL Statement"
        '
        'ToolViewRefresh
        '
        Me.ToolViewRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolViewRefresh.Image = CType(resources.GetObject("ToolViewRefresh.Image"), System.Drawing.Image)
        Me.ToolViewRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolViewRefresh.Name = "ToolViewRefresh"
        Me.ToolViewRefresh.Size = New System.Drawing.Size(23, 22)
        Me.ToolViewRefresh.Tag = "@REFRESH&"
        Me.ToolViewRefresh.Text = "Refresh"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolQueryMode
        '
        Me.ToolQueryMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolQueryMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewQModeAll, Me.mnuViewQModeSummLink, Me.mnuViewQModeSummRpt, Me.mnuViewQModeDataLink, Me.mnuViewQModeDetRpt, Me.mnuViewQModeIncHidTables, Me.mnuViewQModeTask})
        Me.ToolQueryMode.Image = CType(resources.GetObject("ToolQueryMode.Image"), System.Drawing.Image)
        Me.ToolQueryMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolQueryMode.Name = "ToolQueryMode"
        Me.ToolQueryMode.Size = New System.Drawing.Size(32, 22)
        Me.ToolQueryMode.Tag = "@FILTER_TYPE"
        Me.ToolQueryMode.Text = "Query Mode"
        '
        'mnuViewQModeAll
        '
        Me.mnuViewQModeAll.Name = "mnuViewQModeAll"
        Me.mnuViewQModeAll.Size = New System.Drawing.Size(179, 22)
        Me.mnuViewQModeAll.Tag = "@ALL"
        Me.mnuViewQModeAll.Text = "All"
        '
        'mnuViewQModeSummLink
        '
        Me.mnuViewQModeSummLink.Name = "mnuViewQModeSummLink"
        Me.mnuViewQModeSummLink.Size = New System.Drawing.Size(179, 22)
        Me.mnuViewQModeSummLink.Tag = "@QMOD_SUMLINK&"
        Me.mnuViewQModeSummLink.Text = "Summary Link"
        '
        'mnuViewQModeSummRpt
        '
        Me.mnuViewQModeSummRpt.Name = "mnuViewQModeSummRpt"
        Me.mnuViewQModeSummRpt.Size = New System.Drawing.Size(179, 22)
        Me.mnuViewQModeSummRpt.Tag = "@QMOD_SUMREPT"
        Me.mnuViewQModeSummRpt.Text = "Summary Report"
        '
        'mnuViewQModeDataLink
        '
        Me.mnuViewQModeDataLink.Name = "mnuViewQModeDataLink"
        Me.mnuViewQModeDataLink.Size = New System.Drawing.Size(179, 22)
        Me.mnuViewQModeDataLink.Tag = "@QMOD_DATALINK"
        Me.mnuViewQModeDataLink.Text = "Data Link"
        '
        'mnuViewQModeDetRpt
        '
        Me.mnuViewQModeDetRpt.Name = "mnuViewQModeDetRpt"
        Me.mnuViewQModeDetRpt.Size = New System.Drawing.Size(179, 22)
        Me.mnuViewQModeDetRpt.Tag = "@QMOD_DETRPT"
        Me.mnuViewQModeDetRpt.Text = "Detail Report"
        '
        'mnuViewQModeIncHidTables
        '
        Me.mnuViewQModeIncHidTables.Name = "mnuViewQModeIncHidTables"
        Me.mnuViewQModeIncHidTables.Size = New System.Drawing.Size(179, 22)
        Me.mnuViewQModeIncHidTables.Tag = "@TALBES_HIDDEN"
        Me.mnuViewQModeIncHidTables.Text = "Include Hidden Tables"
        '
        'mnuViewQModeTask
        '
        Me.mnuViewQModeTask.Name = "mnuViewQModeTask"
        Me.mnuViewQModeTask.Size = New System.Drawing.Size(179, 22)
        Me.mnuViewQModeTask.Tag = "@MNU_TASKS"
        Me.mnuViewQModeTask.Text = "Task"
        '
        'ToolEditUndo
        '
        Me.ToolEditUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolEditUndo.Image = CType(resources.GetObject("ToolEditUndo.Image"), System.Drawing.Image)
        Me.ToolEditUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolEditUndo.Name = "ToolEditUndo"
        Me.ToolEditUndo.Size = New System.Drawing.Size(23, 22)
        Me.ToolEditUndo.Tag = "@UNDO &U"
        Me.ToolEditUndo.Text = "Undo"
        '
        'ToolEditRedo
        '
        Me.ToolEditRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolEditRedo.Image = CType(resources.GetObject("ToolEditRedo.Image"), System.Drawing.Image)
        Me.ToolEditRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolEditRedo.Name = "ToolEditRedo"
        Me.ToolEditRedo.Size = New System.Drawing.Size(23, 22)
        Me.ToolEditRedo.Tag = "@REDO &R"
        Me.ToolEditRedo.Text = "Redo"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'ToolEditFind
        '
        Me.ToolEditFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolEditFind.Image = CType(resources.GetObject("ToolEditFind.Image"), System.Drawing.Image)
        Me.ToolEditFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolEditFind.Name = "ToolEditFind"
        Me.ToolEditFind.Size = New System.Drawing.Size(23, 22)
        Me.ToolEditFind.Tag = "@FIND&"
        Me.ToolEditFind.Text = "Find"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'ToolOutputPrint
        '
        Me.ToolOutputPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolOutputPrint.Image = CType(resources.GetObject("ToolOutputPrint.Image"), System.Drawing.Image)
        Me.ToolOutputPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolOutputPrint.Name = "ToolOutputPrint"
        Me.ToolOutputPrint.Size = New System.Drawing.Size(23, 22)
        Me.ToolOutputPrint.Tag = "@PRINT&"
        Me.ToolOutputPrint.Text = "Print"
        '
        'ToolViewLookupList
        '
        Me.ToolViewLookupList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolViewLookupList.Image = CType(resources.GetObject("ToolViewLookupList.Image"), System.Drawing.Image)
        Me.ToolViewLookupList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolViewLookupList.Name = "ToolViewLookupList"
        Me.ToolViewLookupList.Size = New System.Drawing.Size(23, 22)
        Me.ToolViewLookupList.Tag = "@LOOKUPLIST"
        Me.ToolViewLookupList.Text = "Lookup List"
        '
        'ToolSQLDebug
        '
        Me.ToolSQLDebug.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolSQLDebug.Image = CType(resources.GetObject("ToolSQLDebug.Image"), System.Drawing.Image)
        Me.ToolSQLDebug.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolSQLDebug.Name = "ToolSQLDebug"
        Me.ToolSQLDebug.Size = New System.Drawing.Size(23, 22)
        Me.ToolSQLDebug.Text = "SQL Debug Window"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolEditClear
        '
        Me.ToolEditClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolEditClear.Image = CType(resources.GetObject("ToolEditClear.Image"), System.Drawing.Image)
        Me.ToolEditClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolEditClear.Name = "ToolEditClear"
        Me.ToolEditClear.Size = New System.Drawing.Size(23, 22)
        Me.ToolEditClear.Tag = "@CLEAR& &r"
        Me.ToolEditClear.Text = "Clear SQL Text"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmTest)
        Me.GroupBox1.Controls.Add(Me.lbMovementGroup)
        Me.GroupBox1.Controls.Add(Me.ckDataAccessGroup)
        Me.GroupBox1.Location = New System.Drawing.Point(331, 82)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(149, 181)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "@GROUP"
        Me.GroupBox1.Text = "Group"
        '
        'cmTest
        '
        Me.cmTest.ContextMenuStrip = Me.cmsContextMenu
        Me.cmTest.Location = New System.Drawing.Point(21, 91)
        Me.cmTest.Name = "cmTest"
        Me.cmTest.Size = New System.Drawing.Size(68, 28)
        Me.cmTest.TabIndex = 2
        Me.cmTest.Tag = "@TEST&"
        Me.cmTest.Text = "&Test"
        Me.cmTest.UseVisualStyleBackColor = True
        '
        'cmsContextMenu
        '
        Me.cmsContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisplayLookupToolStripMenuItem, Me.QueryModeToolStripMenuItem, Me.ToolStripSeparator11, Me.FindToolStripMenuItem, Me.RefreshToolStripMenuItem, Me.HideCodePath, Me.viewClassicQuery})
        Me.cmsContextMenu.Name = "ContextMenu"
        Me.cmsContextMenu.Size = New System.Drawing.Size(153, 164)
        '
        'DisplayLookupToolStripMenuItem
        '
        Me.DisplayLookupToolStripMenuItem.Image = CType(resources.GetObject("DisplayLookupToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DisplayLookupToolStripMenuItem.Name = "DisplayLookupToolStripMenuItem"
        Me.DisplayLookupToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DisplayLookupToolStripMenuItem.Tag = "@LOOKUPLIST"
        Me.DisplayLookupToolStripMenuItem.Text = "&Lookup"
        '
        'QueryModeToolStripMenuItem
        '
        Me.QueryModeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllToolStripMenuItem, Me.SummaryLinkToolStripMenuItem, Me.SummaryReportToolStripMenuItem, Me.DataLinkToolStripMenuItem, Me.DetailReportToolStripMenuItem, Me.HiddenTablesToolStripMenuItem, Me.TaskToolStripMenuItem})
        Me.QueryModeToolStripMenuItem.Name = "QueryModeToolStripMenuItem"
        Me.QueryModeToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.QueryModeToolStripMenuItem.Tag = "@QUERY_MODE"
        Me.QueryModeToolStripMenuItem.Text = "Query Mode"
        '
        'AllToolStripMenuItem
        '
        Me.AllToolStripMenuItem.Checked = True
        Me.AllToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AllToolStripMenuItem.Name = "AllToolStripMenuItem"
        Me.AllToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.AllToolStripMenuItem.Tag = "@ALL"
        Me.AllToolStripMenuItem.Text = "All"
        '
        'SummaryLinkToolStripMenuItem
        '
        Me.SummaryLinkToolStripMenuItem.Name = "SummaryLinkToolStripMenuItem"
        Me.SummaryLinkToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.SummaryLinkToolStripMenuItem.Tag = "@QMOD_SUMLINK&"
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
        'HiddenTablesToolStripMenuItem
        '
        Me.HiddenTablesToolStripMenuItem.Name = "HiddenTablesToolStripMenuItem"
        Me.HiddenTablesToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.HiddenTablesToolStripMenuItem.Tag = "@TALBES_HIDDEN"
        Me.HiddenTablesToolStripMenuItem.Text = "Hidden Tables"
        '
        'TaskToolStripMenuItem
        '
        Me.TaskToolStripMenuItem.Name = "TaskToolStripMenuItem"
        Me.TaskToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.TaskToolStripMenuItem.Tag = "@MNU_TASKS"
        Me.TaskToolStripMenuItem.Text = "Task"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(149, 6)
        '
        'FindToolStripMenuItem
        '
        Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
        Me.FindToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.FindToolStripMenuItem.Tag = "@FIND&"
        Me.FindToolStripMenuItem.Text = "Find"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.RefreshToolStripMenuItem.Tag = "@REFRESH&"
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'HideCodePath
        '
        Me.HideCodePath.Name = "HideCodePath"
        Me.HideCodePath.Size = New System.Drawing.Size(152, 22)
        Me.HideCodePath.Tag = "@CODE_PATH_HIDE"
        Me.HideCodePath.Text = "Hide Code Path"
        '
        'viewClassicQuery
        '
        Me.viewClassicQuery.Image = CType(resources.GetObject("viewClassicQuery.Image"), System.Drawing.Image)
        Me.viewClassicQuery.Name = "viewClassicQuery"
        Me.viewClassicQuery.Size = New System.Drawing.Size(152, 22)
        Me.viewClassicQuery.Text = "Classic Query"
        Me.viewClassicQuery.Visible = False
        '
        'lbMovementGroup
        '
        Me.lbMovementGroup.AutoSize = True
        Me.lbMovementGroup.Location = New System.Drawing.Point(21, 62)
        Me.lbMovementGroup.Name = "lbMovementGroup"
        Me.lbMovementGroup.Size = New System.Drawing.Size(89, 13)
        Me.lbMovementGroup.TabIndex = 1
        Me.lbMovementGroup.Tag = "@MOVE_GRP"
        Me.lbMovementGroup.Text = "Movement Group"
        '
        'ckDataAccessGroup
        '
        Me.ckDataAccessGroup.AutoSize = True
        Me.ckDataAccessGroup.Location = New System.Drawing.Point(24, 30)
        Me.ckDataAccessGroup.Name = "ckDataAccessGroup"
        Me.ckDataAccessGroup.Size = New System.Drawing.Size(119, 17)
        Me.ckDataAccessGroup.TabIndex = 0
        Me.ckDataAccessGroup.Tag = "@DAG"
        Me.ckDataAccessGroup.Text = "Data Access Group"
        Me.ckDataAccessGroup.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(487, 82)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(190, 150)
        Me.TabControl1.TabIndex = 37
        Me.TabControl1.Tag = ""
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListView1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(182, 124)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Tag = "@ABSOLUTE"
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        ListViewItem1.Tag = "@ACC_LEVEL"
        ListViewItem2.Tag = "@ACC_NAME"
        Me.ListView1.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.ListView1.Location = New System.Drawing.Point(17, 12)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(138, 89)
        Me.ListView1.TabIndex = 37
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Tag = "@ACC"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = "@ACC_DESC"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ComboBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(182, 124)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Tag = "@ABOUT"
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"@ACC", "@ACC_NAME", "@ACC_DESC"})
        Me.ComboBox1.Location = New System.Drawing.Point(29, 20)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox1.TabIndex = 36
        '
        'ucFentenoUpdates
        '
        Me.ucFentenoUpdates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucFentenoUpdates.Location = New System.Drawing.Point(0, 276)
        Me.ucFentenoUpdates.Name = "ucFentenoUpdates"
        Me.ucFentenoUpdates.Size = New System.Drawing.Size(665, 384)
        Me.ucFentenoUpdates.TabIndex = 34
        '
        'wnSample6
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(677, 672)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ucFentenoUpdates)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.MainMenu)
        Me.Controls.Add(Me.cmLanguageSetEnglish)
        Me.Controls.Add(Me.CmLanguageSetGerman)
        Me.Controls.Add(Me.cmConvertQueryToGerman)
        Me.Controls.Add(Me.cmConvertQueryToNeutral)
        Me.Name = "wnSample6"
        Me.Text = "Sample6"
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.cmsContextMenu.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmConvertQueryToGerman As System.Windows.Forms.Button
    Friend WithEvents cmConvertQueryToNeutral As System.Windows.Forms.Button
    Friend WithEvents cmLanguageSetEnglish As System.Windows.Forms.Button
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents ParentBarFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNewQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParentBarEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditFindNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParentBarOutput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOutputPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOutputXL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOutputXml As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParentBarTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsSQLDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunSQLStatementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParentBarHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolFileNewQuery As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFileOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFileSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolViewRunSQL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolViewRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolQueryMode As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuViewQModeAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeSummLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeSummRpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeDataLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeDetRpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeIncHidTables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeTask As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolEditUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolEditRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolEditFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolOutputPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolViewLookupList As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolSQLDebug As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolEditClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbMovementGroup As System.Windows.Forms.Label
    Friend WithEvents ckDataAccessGroup As System.Windows.Forms.CheckBox
    Friend WithEvents cmTest As System.Windows.Forms.Button
    Friend WithEvents ucFentenoUpdates As Agora.CommonUI.FentenoUpdatesControl
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmsContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DisplayLookupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QueryModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryLinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataLinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HiddenTablesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TaskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideCodePath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents viewClassicQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmLanguageSetGerman As System.Windows.Forms.Button
End Class
End Namespace
