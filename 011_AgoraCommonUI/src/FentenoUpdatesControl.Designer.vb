<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FentenoUpdatesControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FentenoUpdatesControl))
        Me.ImgProducts = New System.Windows.Forms.ImageList(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ImgUpdates = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.grInstalledAlrivik = New System.Windows.Forms.GroupBox
        Me.lvProducts = New System.Windows.Forms.ListView
        Me.grFentenoUpdates = New System.Windows.Forms.GroupBox
        Me.pbProgress = New System.Windows.Forms.ProgressBar
        Me.pcBusy = New System.Windows.Forms.PictureBox
        Me.cmDownloadUpdates = New System.Windows.Forms.Button
        Me.LbUpdateServer = New System.Windows.Forms.Label
        Me.cmCheckForUpdates = New System.Windows.Forms.Button
        Me.cmBrowse = New System.Windows.Forms.Button
        Me.cbUpdateServers = New System.Windows.Forms.ComboBox
        Me.lvUpdates = New System.Windows.Forms.ListView
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.grInstalledAlrivik.SuspendLayout()
        Me.grFentenoUpdates.SuspendLayout()
        CType(Me.pcBusy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImgProducts
        '
        Me.ImgProducts.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgProducts.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgProducts.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImgUpdates
        '
        Me.ImgUpdates.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgUpdates.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgUpdates.TransparentColor = System.Drawing.Color.Transparent
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grInstalledAlrivik)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grFentenoUpdates)
        Me.SplitContainer1.Size = New System.Drawing.Size(571, 343)
        Me.SplitContainer1.SplitterDistance = 171
        Me.SplitContainer1.TabIndex = 30
        '
        'grInstalledAlrivik
        '
        Me.grInstalledAlrivik.Controls.Add(Me.lvProducts)
        Me.grInstalledAlrivik.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grInstalledAlrivik.Location = New System.Drawing.Point(0, 0)
        Me.grInstalledAlrivik.Name = "grInstalledAlrivik"
        Me.grInstalledAlrivik.Size = New System.Drawing.Size(571, 171)
        Me.grInstalledAlrivik.TabIndex = 22
        Me.grInstalledAlrivik.TabStop = False
        Me.grInstalledAlrivik.Tag = "@CURRENT"
        Me.grInstalledAlrivik.Text = "Current"
        '
        'lvProducts
        '
        Me.lvProducts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvProducts.BackColor = System.Drawing.SystemColors.Window
        Me.lvProducts.BackgroundImageTiled = True
        Me.lvProducts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvProducts.FullRowSelect = True
        Me.lvProducts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvProducts.Location = New System.Drawing.Point(6, 19)
        Me.lvProducts.MultiSelect = False
        Me.lvProducts.Name = "lvProducts"
        Me.lvProducts.Size = New System.Drawing.Size(559, 146)
        Me.lvProducts.TabIndex = 14
        Me.lvProducts.UseCompatibleStateImageBehavior = False
        Me.lvProducts.View = System.Windows.Forms.View.SmallIcon
        '
        'grFentenoUpdates
        '
        Me.grFentenoUpdates.Controls.Add(Me.pbProgress)
        Me.grFentenoUpdates.Controls.Add(Me.pcBusy)
        Me.grFentenoUpdates.Controls.Add(Me.cmDownloadUpdates)
        Me.grFentenoUpdates.Controls.Add(Me.LbUpdateServer)
        Me.grFentenoUpdates.Controls.Add(Me.cmCheckForUpdates)
        Me.grFentenoUpdates.Controls.Add(Me.cmBrowse)
        Me.grFentenoUpdates.Controls.Add(Me.cbUpdateServers)
        Me.grFentenoUpdates.Controls.Add(Me.lvUpdates)
        Me.grFentenoUpdates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grFentenoUpdates.Location = New System.Drawing.Point(0, 0)
        Me.grFentenoUpdates.Name = "grFentenoUpdates"
        Me.grFentenoUpdates.Size = New System.Drawing.Size(571, 168)
        Me.grFentenoUpdates.TabIndex = 23
        Me.grFentenoUpdates.TabStop = False
        Me.grFentenoUpdates.Tag = "@UPDATES"
        Me.grFentenoUpdates.Text = "Updates"
        '
        'pbProgress
        '
        Me.pbProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbProgress.Location = New System.Drawing.Point(211, 19)
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(144, 21)
        Me.pbProgress.TabIndex = 15
        '
        'pcBusy
        '
        Me.pcBusy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pcBusy.Image = CType(resources.GetObject("pcBusy.Image"), System.Drawing.Image)
        Me.pcBusy.Location = New System.Drawing.Point(361, 13)
        Me.pcBusy.Name = "pcBusy"
        Me.pcBusy.Size = New System.Drawing.Size(32, 32)
        Me.pcBusy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pcBusy.TabIndex = 29
        Me.pcBusy.TabStop = False
        Me.pcBusy.Visible = False
        '
        'cmDownloadUpdates
        '
        Me.cmDownloadUpdates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmDownloadUpdates.Location = New System.Drawing.Point(432, 46)
        Me.cmDownloadUpdates.Name = "cmDownloadUpdates"
        Me.cmDownloadUpdates.Size = New System.Drawing.Size(123, 25)
        Me.cmDownloadUpdates.TabIndex = 28
        Me.cmDownloadUpdates.Tag = "@DOWNLOAD &D"
        Me.cmDownloadUpdates.Text = "&Download"
        Me.cmDownloadUpdates.UseVisualStyleBackColor = True
        '
        'LbUpdateServer
        '
        Me.LbUpdateServer.AutoSize = True
        Me.LbUpdateServer.Location = New System.Drawing.Point(6, 27)
        Me.LbUpdateServer.Name = "LbUpdateServer"
        Me.LbUpdateServer.Size = New System.Drawing.Size(82, 13)
        Me.LbUpdateServer.TabIndex = 27
        Me.LbUpdateServer.Tag = "@SERVER_OR_FOLD"
        Me.LbUpdateServer.Text = "Server or Folder"
        '
        'cmCheckForUpdates
        '
        Me.cmCheckForUpdates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmCheckForUpdates.Location = New System.Drawing.Point(432, 13)
        Me.cmCheckForUpdates.Name = "cmCheckForUpdates"
        Me.cmCheckForUpdates.Size = New System.Drawing.Size(123, 27)
        Me.cmCheckForUpdates.TabIndex = 26
        Me.cmCheckForUpdates.Tag = "@CHECK &C"
        Me.cmCheckForUpdates.Text = "&Check"
        Me.cmCheckForUpdates.UseVisualStyleBackColor = True
        '
        'cmBrowse
        '
        Me.cmBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmBrowse.Location = New System.Drawing.Point(361, 46)
        Me.cmBrowse.Name = "cmBrowse"
        Me.cmBrowse.Size = New System.Drawing.Size(25, 19)
        Me.cmBrowse.TabIndex = 25
        Me.cmBrowse.Text = "..."
        Me.cmBrowse.UseVisualStyleBackColor = True
        '
        'cbUpdateServers
        '
        Me.cbUpdateServers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbUpdateServers.FormattingEnabled = True
        Me.cbUpdateServers.Location = New System.Drawing.Point(6, 46)
        Me.cbUpdateServers.Name = "cbUpdateServers"
        Me.cbUpdateServers.Size = New System.Drawing.Size(349, 21)
        Me.cbUpdateServers.TabIndex = 24
        '
        'lvUpdates
        '
        Me.lvUpdates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvUpdates.BackColor = System.Drawing.SystemColors.Window
        Me.lvUpdates.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvUpdates.FullRowSelect = True
        Me.lvUpdates.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvUpdates.Location = New System.Drawing.Point(6, 77)
        Me.lvUpdates.MultiSelect = False
        Me.lvUpdates.Name = "lvUpdates"
        Me.lvUpdates.Size = New System.Drawing.Size(559, 85)
        Me.lvUpdates.TabIndex = 14
        Me.lvUpdates.UseCompatibleStateImageBehavior = False
        Me.lvUpdates.View = System.Windows.Forms.View.SmallIcon
        '
        'ucFentenoUpdates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ucFentenoUpdates"
        Me.Size = New System.Drawing.Size(571, 343)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.grInstalledAlrivik.ResumeLayout(False)
        Me.grFentenoUpdates.ResumeLayout(False)
        Me.grFentenoUpdates.PerformLayout()
        CType(Me.pcBusy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#Region "Winforms Controls"
    Friend WithEvents ImgProducts As System.Windows.Forms.ImageList
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ImgUpdates As System.Windows.Forms.ImageList
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grInstalledAlrivik As System.Windows.Forms.GroupBox
    Friend WithEvents lvProducts As System.Windows.Forms.ListView
    Friend WithEvents grFentenoUpdates As System.Windows.Forms.GroupBox
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents pcBusy As System.Windows.Forms.PictureBox
    Friend WithEvents cmDownloadUpdates As System.Windows.Forms.Button
    Friend WithEvents LbUpdateServer As System.Windows.Forms.Label
    Friend WithEvents cmCheckForUpdates As System.Windows.Forms.Button
    Friend WithEvents cmBrowse As System.Windows.Forms.Button
    Friend WithEvents cbUpdateServers As System.Windows.Forms.ComboBox
    Friend WithEvents lvUpdates As System.Windows.Forms.ListView
#End Region
End Class
