<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCFentenoListNew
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCFentenoListNew))
        Me.tvFentenoListNew = New System.Windows.Forms.TreeView
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DisplayLookupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.QueryModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeSummLink = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeSummRpt = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeDataLink = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeDetRpt = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeIncHidTables = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewQModeTask = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HideCodePath = New System.Windows.Forms.ToolStripMenuItem
        Me.viewClassicQuery = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.StateImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvFentenoListNew
        '
        Me.tvFentenoListNew.AllowDrop = True
        Me.tvFentenoListNew.ContextMenuStrip = Me.ContextMenu
        Me.tvFentenoListNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFentenoListNew.HideSelection = False
        Me.tvFentenoListNew.HotTracking = True
        Me.tvFentenoListNew.ImageIndex = 0
        Me.tvFentenoListNew.ImageList = Me.LeftImageList
        Me.tvFentenoListNew.Location = New System.Drawing.Point(0, 0)
        Me.tvFentenoListNew.Name = "tvFentenoListNew"
        Me.tvFentenoListNew.SelectedImageIndex = 0
        Me.tvFentenoListNew.Size = New System.Drawing.Size(205, 659)
        Me.tvFentenoListNew.TabIndex = 0
        '
        'ContextMenu
        '
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisplayLookupToolStripMenuItem, Me.QueryModeToolStripMenuItem, Me.ToolStripSeparator1, Me.FindToolStripMenuItem, Me.RefreshToolStripMenuItem, Me.HideCodePath, Me.viewClassicQuery})
        Me.ContextMenu.Name = "ContextMenu"
        Me.ContextMenu.Size = New System.Drawing.Size(153, 164)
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
        Me.QueryModeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewQModeAll, Me.mnuViewQModeSummLink, Me.mnuViewQModeSummRpt, Me.mnuViewQModeDataLink, Me.mnuViewQModeDetRpt, Me.mnuViewQModeIncHidTables, Me.mnuViewQModeTask})
        Me.QueryModeToolStripMenuItem.Image = My.Resources.Resources.funnel
        Me.QueryModeToolStripMenuItem.Name = "QueryModeToolStripMenuItem"
        Me.QueryModeToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.QueryModeToolStripMenuItem.Tag = "@QUERY_MODE"
        Me.QueryModeToolStripMenuItem.Text = "Query Mode"
        '
        'mnuViewQModeAll
        '
        Me.mnuViewQModeAll.Name = "mnuViewQModeAll"
        Me.mnuViewQModeAll.Size = New System.Drawing.Size(154, 22)
        Me.mnuViewQModeAll.Tag = "@ALL"
        Me.mnuViewQModeAll.Text = "All"
        '
        'mnuViewQModeSummLink
        '
        Me.mnuViewQModeSummLink.Name = "mnuViewQModeSummLink"
        Me.mnuViewQModeSummLink.Size = New System.Drawing.Size(154, 22)
        Me.mnuViewQModeSummLink.Tag = "@QMOD_SUMLINK&"
        Me.mnuViewQModeSummLink.Text = "Summary Link"
        '
        'mnuViewQModeSummRpt
        '
        Me.mnuViewQModeSummRpt.Name = "mnuViewQModeSummRpt"
        Me.mnuViewQModeSummRpt.Size = New System.Drawing.Size(154, 22)
        Me.mnuViewQModeSummRpt.Tag = "@QMOD_SUMREPT"
        Me.mnuViewQModeSummRpt.Text = "Summary Report"
        '
        'mnuViewQModeDataLink
        '
        Me.mnuViewQModeDataLink.Name = "mnuViewQModeDataLink"
        Me.mnuViewQModeDataLink.Size = New System.Drawing.Size(154, 22)
        Me.mnuViewQModeDataLink.Tag = "@QMOD_DATALINK"
        Me.mnuViewQModeDataLink.Text = "Reference Link"
        '
        'mnuViewQModeDetRpt
        '
        Me.mnuViewQModeDetRpt.Name = "mnuViewQModeDetRpt"
        Me.mnuViewQModeDetRpt.Size = New System.Drawing.Size(154, 22)
        Me.mnuViewQModeDetRpt.Tag = "@QMOD_DETRPT"
        Me.mnuViewQModeDetRpt.Text = "Detail Report"
        '
        'mnuViewQModeIncHidTables
        '
        Me.mnuViewQModeIncHidTables.Checked = True
        Me.mnuViewQModeIncHidTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewQModeIncHidTables.Name = "mnuViewQModeIncHidTables"
        Me.mnuViewQModeIncHidTables.Size = New System.Drawing.Size(154, 22)
        Me.mnuViewQModeIncHidTables.Tag = "@TALBES_HIDDEN"
        Me.mnuViewQModeIncHidTables.Text = "Hidden Tables"
        '
        'mnuViewQModeTask
        '
        Me.mnuViewQModeTask.Name = "mnuViewQModeTask"
        Me.mnuViewQModeTask.Size = New System.Drawing.Size(154, 22)
        Me.mnuViewQModeTask.Tag = "@MNU_TASKS"
        Me.mnuViewQModeTask.Text = "Task"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'FindToolStripMenuItem
        '
        Me.FindToolStripMenuItem.Image = My.Resources.Resources.find
        Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
        Me.FindToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.FindToolStripMenuItem.Tag = "@FIND&"
        Me.FindToolStripMenuItem.Text = "Find"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Image = My.Resources.Resources.refresh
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
        'LeftImageList
        '
        Me.LeftImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.LeftImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.LeftImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "")
        Me.imgList.Images.SetKeyName(1, "")
        Me.imgList.Images.SetKeyName(2, "")
        Me.imgList.Images.SetKeyName(3, "")
        Me.imgList.Images.SetKeyName(4, "")
        Me.imgList.Images.SetKeyName(5, "")
        Me.imgList.Images.SetKeyName(6, "")
        Me.imgList.Images.SetKeyName(7, "")
        Me.imgList.Images.SetKeyName(8, "")
        Me.imgList.Images.SetKeyName(9, "")
        Me.imgList.Images.SetKeyName(10, "")
        Me.imgList.Images.SetKeyName(11, "")
        Me.imgList.Images.SetKeyName(12, "")
        Me.imgList.Images.SetKeyName(13, "")
        Me.imgList.Images.SetKeyName(14, "curr2Bmp.BMP")
        Me.imgList.Images.SetKeyName(15, "string3.BMP")
        Me.imgList.Images.SetKeyName(16, "number3.BMP")
        Me.imgList.Images.SetKeyName(17, "date1.BMP")
        Me.imgList.Images.SetKeyName(18, "ped1.BMP")
        Me.imgList.Images.SetKeyName(19, "time2.BMP")
        Me.imgList.Images.SetKeyName(20, "perc3.BMP")
        Me.imgList.Images.SetKeyName(21, "superfield.bmp")
        '
        'StateImageList
        '
        Me.StateImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.StateImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.StateImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'UCFentenoListNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tvFentenoListNew)
        Me.Name = "UCFentenoListNew"
        Me.Size = New System.Drawing.Size(205, 659)
        Me.ContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvFentenoListNew As System.Windows.Forms.TreeView
    Friend WithEvents LeftImageList As System.Windows.Forms.ImageList
    Friend WithEvents StateImageList As System.Windows.Forms.ImageList
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayLookupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QueryModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeSummLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeSummRpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeDataLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeDetRpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeTask As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQModeIncHidTables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents viewClassicQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideCodePath As System.Windows.Forms.ToolStripMenuItem
End Class
