Imports System.ComponentModel
Imports Agora.Common.Base
Imports Agora.Common.UI.Controls
Imports Agora.Engine
Imports Agora.Gateway

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class QueryDefinitionControl
    Inherits UserControl

    ''' <summary>
    ''' Stays Nothing unless assigned, because InitializeComponent never creates it; the Dispose
    ''' guard depends on that.
    ''' </summary>
    Private components As IContainer

    ''' <summary>
    ''' splMain is split horizontally: the filter label and grid sit in Panel1, and splBottom fills
    ''' Panel2. splBottom splits the selection tree on the left from the output area on the right.
    ''' </summary>
    Friend WithEvents splMain As SplitContainer
    Friend WithEvents splBottom As SplitContainer
    Friend WithEvents tvSelection As TreeView
    ''' <summary>
    ''' tsOptions is undocked and stacks its buttons vertically at the top-left of splBottom.Panel2.
    ''' lblOutput and dgvOutput start at x 25, leaving that strip free for the toolbar.
    ''' </summary>
    Friend WithEvents tsOptions As ToolStrip
    ''' <summary>
    ''' The toolbar buttons show only their resource images, with no Text. Their Tag values are
    ''' "@"-prefixed keys, in the same form as the label Tags.
    ''' </summary>
    Friend WithEvents tsbTableAdd As ToolStripButton
    Friend WithEvents tsbTableRemove As ToolStripButton
    Friend WithEvents tsbNavigateUp As ToolStripButton
    Friend WithEvents tsbNavigateDown As ToolStripButton
    ''' <summary>
    ''' On screen the buttons run Add, Remove, Top, Up, Down, Last, which is the AddRange order and
    ''' not the declaration order.
    ''' </summary>
    Friend WithEvents tsbNavigateTop As ToolStripButton
    Friend WithEvents tsbNavigateLast As ToolStripButton
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to this label, nor to lblOutput
    ''' or lblFilters.
    ''' </summary>
    Friend lblSelection As CommonLabelGradient
    Friend lblOutput As CommonLabelGradient
    ''' <summary>
    ''' lblLineWiper has the default top-left anchor, so it keeps its place at (2, 303) in
    ''' splBottom.Panel2 when the control is resized.
    ''' </summary>
    Friend WithEvents lblLineWiper As Label
    ''' <summary>
    ''' Both grids are anchored on all four sides, so they grow with their panels in both
    ''' directions. The labels above them are anchored top, left and right, so they stretch only in
    ''' width.
    ''' </summary>
    Friend WithEvents dgvFilter As CommonDataGridView
    Friend lblFilters As CommonLabelGradient
    Friend WithEvents dgvOutput As CommonDataGridView

    Private _agora As Gateway.csAgora
    Private _referenceProvider As CommonUIReferenceProvider
    Private _queryModes As Dictionary(Of String, String)
    Private _products As Dictionary(Of String, String)
    Private _filterQueryMode As qdFilterItem = Nothing
    Private _filterProduct As qdFilterItem = Nothing
    Private _filterTable As qdFilterItem = Nothing
    Private _filterSuperFields As Dictionary(Of String, qdFilterItem)
    Private _filterMandatoryFields As Dictionary(Of String, qdFilterItem)
    Private _IsResizeRequired As Boolean
    Private _WidthMinimum As Integer = 100
    Private _WidthMaximum As Integer = 200
    Private _outputExtractTypesAggregationsTextAndDates As Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
    Private _outputExtractTypesAggregationsNumeric As Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
    Private _outputExtractTypesNoAggregations As Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
    Private _outputExtractTypesHierarchy As Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
    ''' <summary>
    ''' This list is created with the control, so it is never Nothing, unlike _queryModes, _products
    ''' and the other dictionaries declared without New.
    ''' </summary>
    Private _selectionOutputCodePaths As List(Of String) = New List(Of String)()
    Private _productCurrent As csDtoProductItem
    Private _productList As csDtoProductList = Nothing
    Private _ignoreEvents As Boolean = False
    Private _cmsFilter As ContextMenuStrip = New ContextMenuStrip()
    Private _cmsOutput As ContextMenuStrip = New ContextMenuStrip()
    Private _icons As Dictionary(Of String, Icon)
    Private _imgList As ImageList = New ImageList()
    Private _toolTip As ToolTip = New ToolTip()
    ''' <summary>
    ''' _windowMetrics starts empty and is keyed by string.
    ''' </summary>
    Private _windowMetrics As Dictionary(Of String, WindowMetrics) = New Dictionary(Of String, WindowMetrics)()
    Private _splBottomPanel2MouseDown As Boolean = False
    ''' <summary>
    ''' Nothing on a Rectangle structure gives Rectangle.Empty (all zero), not a null reference.
    ''' </summary>
    Private _splBottomPanel2RectanglePrevious As Rectangle = Nothing
    Private _splBottomPanel2LocationOffset As Point
    Private _splBottomPanel2Result As Integer
    Private _colours As Colours = New Colours()
    Private _defaultProduct As String = ""
    Private _defaultTable As String = ""
    ''' <summary>
    ''' _defaultSuperField maps each string key to a string array and is empty at construction.
    ''' </summary>
    Private _defaultSuperField As Dictionary(Of String, String()) = New Dictionary(Of String, String())()

    ''' <summary>
    ''' Field initializers run before this body, so the context menus, image list and tooltip
    ''' already exist here; the child controls exist only after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' With Just My Code enabled, DebuggerNonUserCode makes the debugger step over Dispose.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose, not on the finalizer path.
        If disposing AndAlso components IsNot Nothing Then
            ' Disposing the container also disposes every component that was added to it.
            components.Dispose()
        End If
        ' Must run whether or not disposing is True, so the base control frees its own handle.
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QueryDefinitionControl))
        Me.splMain = New System.Windows.Forms.SplitContainer()
        Me.lblFilters = New Agora.Common.UI.Controls.CommonLabelGradient()
        Me.dgvFilter = New Agora.Common.UI.Controls.CommonDataGridView()
        Me.splBottom = New System.Windows.Forms.SplitContainer()
        Me.tvSelection = New System.Windows.Forms.TreeView()
        Me.lblSelection = New Agora.Common.UI.Controls.CommonLabelGradient()
        Me.lblLineWiper = New System.Windows.Forms.Label()
        Me.tsOptions = New System.Windows.Forms.ToolStrip()
        Me.tsbTableAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsbTableRemove = New System.Windows.Forms.ToolStripButton()
        Me.tsbNavigateTop = New System.Windows.Forms.ToolStripButton()
        Me.tsbNavigateUp = New System.Windows.Forms.ToolStripButton()
        Me.tsbNavigateDown = New System.Windows.Forms.ToolStripButton()
        Me.tsbNavigateLast = New System.Windows.Forms.ToolStripButton()
        Me.lblOutput = New Agora.Common.UI.Controls.CommonLabelGradient()
        Me.dgvOutput = New Agora.Common.UI.Controls.CommonDataGridView()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        CType(Me.dgvFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splBottom.Panel1.SuspendLayout()
        Me.splBottom.Panel2.SuspendLayout()
        Me.splBottom.SuspendLayout()
        Me.tsOptions.SuspendLayout()
        CType(Me.dgvOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Name = "splMain"
        Me.splMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splMain.Panel1
        '
        Me.splMain.Panel1.Controls.Add(Me.lblFilters)
        Me.splMain.Panel1.Controls.Add(Me.dgvFilter)
        '
        'splMain.Panel2
        '
        Me.splMain.Panel2.Controls.Add(Me.splBottom)
        Me.splMain.Size = New System.Drawing.Size(711, 548)
        Me.splMain.SplitterDistance = 248
        Me.splMain.TabIndex = 18
        '
        'lblFilters
        '
        Me.lblFilters.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblFilters.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblFilters.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilters.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblFilters.Location = New System.Drawing.Point(0, 1)
        Me.lblFilters.Name = "lblFilters"
        Me.lblFilters.Size = New System.Drawing.Size(710, 20)
        Me.lblFilters.TabIndex = 21
        Me.lblFilters.Tag = "@FILTERS"
        Me.lblFilters.Text = "Filters"
        '
        'dgvFilter
        '
        Me.dgvFilter.AllowDrag = False
        Me.dgvFilter.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgvFilter.ColumnHeaderRowCount = 1
        Me.dgvFilter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFilter.Location = New System.Drawing.Point(0, 21)
        Me.dgvFilter.Name = "dgvFilter"
        Me.dgvFilter.Size = New System.Drawing.Size(710, 227)
        Me.dgvFilter.TabIndex = 20
        '
        'splBottom
        '
        Me.splBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splBottom.Location = New System.Drawing.Point(0, 0)
        Me.splBottom.Name = "splBottom"
        '
        'splBottom.Panel1
        '
        Me.splBottom.Panel1.Controls.Add(Me.tvSelection)
        Me.splBottom.Panel1.Controls.Add(Me.lblSelection)
        '
        'splBottom.Panel2
        '
        Me.splBottom.Panel2.Controls.Add(Me.lblLineWiper)
        Me.splBottom.Panel2.Controls.Add(Me.tsOptions)
        Me.splBottom.Panel2.Controls.Add(Me.lblOutput)
        Me.splBottom.Panel2.Controls.Add(Me.dgvOutput)
        Me.splBottom.Size = New System.Drawing.Size(711, 296)
        Me.splBottom.SplitterDistance = 323
        Me.splBottom.TabIndex = 0
        '
        'tvSelection
        '
        Me.tvSelection.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tvSelection.Location = New System.Drawing.Point(0, 20)
        Me.tvSelection.Name = "tvSelection"
        Me.tvSelection.Size = New System.Drawing.Size(323, 275)
        Me.tvSelection.TabIndex = 17
        '
        'lblSelection
        '
        Me.lblSelection.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblSelection.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelection.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblSelection.Location = New System.Drawing.Point(0, 0)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(322, 20)
        Me.lblSelection.TabIndex = 18
        Me.lblSelection.Tag = "@XLB_SLCTN_LIST"
        Me.lblSelection.Text = "Selection List"
        '
        'lblLineWiper
        '
        Me.lblLineWiper.Location = New System.Drawing.Point(2, 303)
        Me.lblLineWiper.Name = "lblLineWiper"
        Me.lblLineWiper.Size = New System.Drawing.Size(21, 23)
        Me.lblLineWiper.TabIndex = 47
        '
        'tsOptions
        '
        Me.tsOptions.Dock = System.Windows.Forms.DockStyle.None
        Me.tsOptions.GripMargin = New System.Windows.Forms.Padding(0)
        Me.tsOptions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbTableAdd, Me.tsbTableRemove, Me.tsbNavigateTop, Me.tsbNavigateUp, Me.tsbNavigateDown, Me.tsbNavigateLast})
        Me.tsOptions.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsOptions.Location = New System.Drawing.Point(0, 0)
        Me.tsOptions.Name = "tsOptions"
        Me.tsOptions.Padding = New System.Windows.Forms.Padding(0)
        Me.tsOptions.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsOptions.Size = New System.Drawing.Size(31, 159)
        Me.tsOptions.TabIndex = 43
        Me.tsOptions.Text = "Toolbar"
        '
        'tsbTableAdd
        '
        Me.tsbTableAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbTableAdd.Image = CType(resources.GetObject("tsbTableAdd.Image"), System.Drawing.Image)
        Me.tsbTableAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.tsbTableAdd.Name = "tsbTableAdd"
        Me.tsbTableAdd.Size = New System.Drawing.Size(30, 20)
        Me.tsbTableAdd.Tag = "@TABLE_ADD"
        '
        'tsbTableRemove
        '
        Me.tsbTableRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbTableRemove.Image = CType(resources.GetObject("tsbTableRemove.Image"), System.Drawing.Image)
        Me.tsbTableRemove.ImageTransparentColor = System.Drawing.Color.White
        Me.tsbTableRemove.Name = "tsbTableRemove"
        Me.tsbTableRemove.Size = New System.Drawing.Size(22, 20)
        Me.tsbTableRemove.Tag = "@TABLE_REMOVE"
        '
        'tsbNavigateTop
        '
        Me.tsbNavigateTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNavigateTop.Image = CType(resources.GetObject("tsbNavigateTop.Image"), System.Drawing.Image)
        Me.tsbNavigateTop.ImageTransparentColor = System.Drawing.Color.White
        Me.tsbNavigateTop.Name = "tsbNavigateTop"
        Me.tsbNavigateTop.Size = New System.Drawing.Size(22, 20)
        Me.tsbNavigateTop.Tag = "@MOVE_TOP"
        '
        'tsbNavigateUp
        '
        Me.tsbNavigateUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNavigateUp.Image = CType(resources.GetObject("tsbNavigateUp.Image"), System.Drawing.Image)
        Me.tsbNavigateUp.ImageTransparentColor = System.Drawing.Color.White
        Me.tsbNavigateUp.Name = "tsbNavigateUp"
        Me.tsbNavigateUp.Size = New System.Drawing.Size(22, 20)
        Me.tsbNavigateUp.Tag = "@XLBM_MOVE_U"
        '
        'tsbNavigateDown
        '
        Me.tsbNavigateDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNavigateDown.Image = CType(resources.GetObject("tsbNavigateDown.Image"), System.Drawing.Image)
        Me.tsbNavigateDown.ImageTransparentColor = System.Drawing.Color.White
        Me.tsbNavigateDown.Name = "tsbNavigateDown"
        Me.tsbNavigateDown.Size = New System.Drawing.Size(22, 20)
        Me.tsbNavigateDown.Tag = "@XLBM_MOVE_D"
        '
        'tsbNavigateLast
        '
        Me.tsbNavigateLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNavigateLast.Image = CType(resources.GetObject("tsbNavigateLast.Image"), System.Drawing.Image)
        Me.tsbNavigateLast.ImageTransparentColor = System.Drawing.Color.White
        Me.tsbNavigateLast.Name = "tsbNavigateLast"
        Me.tsbNavigateLast.Size = New System.Drawing.Size(22, 20)
        Me.tsbNavigateLast.Tag = "@MOVE_BOTTOM"
        '
        'lblOutput
        '
        Me.lblOutput.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblOutput.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblOutput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutput.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblOutput.Location = New System.Drawing.Point(25, 0)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(358, 20)
        Me.lblOutput.TabIndex = 19
        Me.lblOutput.Tag = "@OUTPUT"
        Me.lblOutput.Text = "Output"
        '
        'dgvOutput
        '
        Me.dgvOutput.AllowDrag = False
        Me.dgvOutput.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgvOutput.ColumnHeaderRowCount = 1
        Me.dgvOutput.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOutput.Location = New System.Drawing.Point(25, 20)
        Me.dgvOutput.Name = "dgvOutput"
        Me.dgvOutput.Size = New System.Drawing.Size(358, 275)
        Me.dgvOutput.TabIndex = 48
        '
        'QueryDefinitionControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.splMain)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "QueryDefinitionControl"
        Me.Size = New System.Drawing.Size(711, 548)
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel2.ResumeLayout(False)
        Me.splMain.ResumeLayout(False)
        CType(Me.dgvFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splBottom.Panel1.ResumeLayout(False)
        Me.splBottom.Panel2.ResumeLayout(False)
        Me.splBottom.Panel2.PerformLayout()
        Me.splBottom.ResumeLayout(False)
        Me.tsOptions.ResumeLayout(False)
        Me.tsOptions.PerformLayout()
        CType(Me.dgvOutput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class
