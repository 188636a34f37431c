<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FentenoCategoriesControl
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FentenoCategoriesControl))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvTables = New System.Windows.Forms.TreeView()
        Me.ImgFields = New System.Windows.Forms.ImageList(Me.components)
        Me.tbSQL = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txSQLstatement = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txCombinationSQL = New System.Windows.Forms.TextBox()
        Me.cmSave = New System.Windows.Forms.Button()
        Me.lvProperties = New System.Windows.Forms.ListView()
        Me.lvPreview = New System.Windows.Forms.ListView()
        Me.cmTest = New System.Windows.Forms.Button()
        Me.lbProperties = New System.Windows.Forms.Label()
        Me.lbPreview = New System.Windows.Forms.Label()
        Me.ImgAlrivik = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.tbSQL.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvTables)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tbSQL)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmSave)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvProperties)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvPreview)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmTest)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lbProperties)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lbPreview)
        Me.SplitContainer1.Size = New System.Drawing.Size(743, 545)
        Me.SplitContainer1.SplitterDistance = 247
        Me.SplitContainer1.TabIndex = 0
        '
        'tvTables
        '
        Me.tvTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvTables.ImageIndex = 0
        Me.tvTables.ImageList = Me.ImgFields
        Me.tvTables.Location = New System.Drawing.Point(0, 0)
        Me.tvTables.Name = "tvTables"
        Me.tvTables.SelectedImageKey = "table"
        Me.tvTables.Size = New System.Drawing.Size(247, 545)
        Me.tvTables.TabIndex = 0
        '
        'ImgFields
        '
        Me.ImgFields.ImageStream = CType(resources.GetObject("ImgFields.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgFields.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgFields.Images.SetKeyName(0, "table")
        Me.ImgFields.Images.SetKeyName(1, "column")
        Me.ImgFields.Images.SetKeyName(2, "join")
        Me.ImgFields.Images.SetKeyName(3, "")
        Me.ImgFields.Images.SetKeyName(4, "hierarchy")
        Me.ImgFields.Images.SetKeyName(5, "database")
        Me.ImgFields.Images.SetKeyName(6, "")
        Me.ImgFields.Images.SetKeyName(7, "folder")
        Me.ImgFields.Images.SetKeyName(8, "")
        Me.ImgFields.Images.SetKeyName(9, "")
        Me.ImgFields.Images.SetKeyName(10, "")
        Me.ImgFields.Images.SetKeyName(11, "")
        Me.ImgFields.Images.SetKeyName(12, "")
        Me.ImgFields.Images.SetKeyName(13, "")
        Me.ImgFields.Images.SetKeyName(14, "currency")
        Me.ImgFields.Images.SetKeyName(15, "string")
        Me.ImgFields.Images.SetKeyName(16, "number")
        Me.ImgFields.Images.SetKeyName(17, "date")
        Me.ImgFields.Images.SetKeyName(18, "period")
        Me.ImgFields.Images.SetKeyName(19, "time")
        Me.ImgFields.Images.SetKeyName(20, "percent")
        '
        'tbSQL
        '
        Me.tbSQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbSQL.Controls.Add(Me.TabPage1)
        Me.tbSQL.Controls.Add(Me.TabPage2)
        Me.tbSQL.Location = New System.Drawing.Point(19, 3)
        Me.tbSQL.Name = "tbSQL"
        Me.tbSQL.SelectedIndex = 0
        Me.tbSQL.Size = New System.Drawing.Size(470, 215)
        Me.tbSQL.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txSQLstatement)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(462, 189)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Tag = "@SQL_STATEMENT"
        Me.TabPage1.Text = "SQL Statement"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txSQLstatement
        '
        Me.txSQLstatement.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txSQLstatement.Location = New System.Drawing.Point(0, 0)
        Me.txSQLstatement.Multiline = True
        Me.txSQLstatement.Name = "txSQLstatement"
        Me.txSQLstatement.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txSQLstatement.Size = New System.Drawing.Size(466, 189)
        Me.txSQLstatement.TabIndex = 1
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txCombinationSQL)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(462, 189)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Tag = "@SQL_STATE_COMB"
        Me.TabPage2.Text = "Combination SQL Statement"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txCombinationSQL
        '
        Me.txCombinationSQL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txCombinationSQL.Location = New System.Drawing.Point(0, 0)
        Me.txCombinationSQL.Multiline = True
        Me.txCombinationSQL.Name = "txCombinationSQL"
        Me.txCombinationSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txCombinationSQL.Size = New System.Drawing.Size(466, 189)
        Me.txCombinationSQL.TabIndex = 2
        '
        'cmSave
        '
        Me.cmSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmSave.Location = New System.Drawing.Point(273, 224)
        Me.cmSave.Name = "cmSave"
        Me.cmSave.Size = New System.Drawing.Size(103, 24)
        Me.cmSave.TabIndex = 9
        Me.cmSave.Tag = "@SAVE&"
        Me.cmSave.Text = "&Save"
        Me.cmSave.UseVisualStyleBackColor = True
        '
        'lvProperties
        '
        Me.lvProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvProperties.Location = New System.Drawing.Point(19, 406)
        Me.lvProperties.Name = "lvProperties"
        Me.lvProperties.Size = New System.Drawing.Size(470, 136)
        Me.lvProperties.TabIndex = 8
        Me.lvProperties.UseCompatibleStateImageBehavior = False
        '
        'lvPreview
        '
        Me.lvPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvPreview.Location = New System.Drawing.Point(19, 267)
        Me.lvPreview.Name = "lvPreview"
        Me.lvPreview.Size = New System.Drawing.Size(470, 120)
        Me.lvPreview.TabIndex = 7
        Me.lvPreview.UseCompatibleStateImageBehavior = False
        '
        'cmTest
        '
        Me.cmTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmTest.Location = New System.Drawing.Point(382, 224)
        Me.cmTest.Name = "cmTest"
        Me.cmTest.Size = New System.Drawing.Size(103, 24)
        Me.cmTest.TabIndex = 6
        Me.cmTest.Tag = "@TEST&"
        Me.cmTest.Text = "&Test"
        Me.cmTest.UseVisualStyleBackColor = True
        '
        'lbProperties
        '
        Me.lbProperties.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbProperties.AutoSize = True
        Me.lbProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbProperties.Location = New System.Drawing.Point(16, 390)
        Me.lbProperties.Name = "lbProperties"
        Me.lbProperties.Size = New System.Drawing.Size(64, 13)
        Me.lbProperties.TabIndex = 5
        Me.lbProperties.Tag = "@PROPERTIES&"
        Me.lbProperties.Text = "Properties"
        '
        'lbPreview
        '
        Me.lbPreview.AutoSize = True
        Me.lbPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPreview.Location = New System.Drawing.Point(16, 251)
        Me.lbPreview.Name = "lbPreview"
        Me.lbPreview.Size = New System.Drawing.Size(52, 13)
        Me.lbPreview.TabIndex = 2
        Me.lbPreview.Tag = "@PREVIEW"
        Me.lbPreview.Text = "Preview"
        '
        'ImgAlrivik
        '
        Me.ImgAlrivik.ImageStream = CType(resources.GetObject("ImgAlrivik.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgAlrivik.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgAlrivik.Images.SetKeyName(0, "table.ico")
        '
        'FentenoCategoriesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ucFentenoCategories"
        Me.Size = New System.Drawing.Size(743, 545)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.tbSQL.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvTables As System.Windows.Forms.TreeView
    Friend WithEvents lbPreview As System.Windows.Forms.Label
    Friend WithEvents ImgAlrivik As System.Windows.Forms.ImageList
    Friend WithEvents ImgFields As System.Windows.Forms.ImageList
    Friend WithEvents lbProperties As System.Windows.Forms.Label
    Friend WithEvents cmTest As System.Windows.Forms.Button
    Friend WithEvents lvPreview As System.Windows.Forms.ListView
    Friend WithEvents lvProperties As System.Windows.Forms.ListView
    Friend WithEvents cmSave As System.Windows.Forms.Button
    Friend WithEvents tbSQL As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents txSQLstatement As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txCombinationSQL As System.Windows.Forms.TextBox

End Class
