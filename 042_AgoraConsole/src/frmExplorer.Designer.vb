<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExplorer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmsMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents msMain As System.Windows.Forms.MenuStrip
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ssMain As System.Windows.Forms.StatusStrip


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmsMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.msMain = New System.Windows.Forms.MenuStrip()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.splcMain = New System.Windows.Forms.SplitContainer()
        Me.tvTree = New Agora.Needle.NeedleTreeView()
        Me.splcMain.Panel1.SuspendLayout()
        Me.splcMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmsMain
        '
        Me.cmsMain.Name = "cmsMain"
        Me.cmsMain.Size = New System.Drawing.Size(61, 4)
        '
        'msMain
        '
        Me.msMain.Location = New System.Drawing.Point(0, 0)
        Me.msMain.Name = "msMain"
        Me.msMain.Size = New System.Drawing.Size(573, 24)
        Me.msMain.TabIndex = 1
        Me.msMain.Text = "MenuStrip1"
        '
        'tsMain
        '
        Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsMain.Location = New System.Drawing.Point(0, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(573, 25)
        Me.tsMain.TabIndex = 3
        Me.tsMain.Text = "ToolStrip1"
        '
        'ssMain
        '
        Me.ssMain.Location = New System.Drawing.Point(0, 484)
        Me.ssMain.Name = "ssMain"
        Me.ssMain.Size = New System.Drawing.Size(573, 22)
        Me.ssMain.TabIndex = 5
        Me.ssMain.Text = "StatusStrip1"
        '
        'splcMain
        '
        Me.splcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splcMain.Location = New System.Drawing.Point(0, 49)
        Me.splcMain.Name = "splcMain"
        '
        'splcMain.Panel1
        '
        Me.splcMain.Panel1.Controls.Add(Me.tvTree)
        Me.splcMain.Size = New System.Drawing.Size(573, 435)
        Me.splcMain.SplitterDistance = 254
        Me.splcMain.TabIndex = 6
        '
        'tvTree
        '
        Me.tvTree.ContextMenuStrip = Me.cmsMain
        Me.tvTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvTree.HideSelection = False
        Me.tvTree.Location = New System.Drawing.Point(0, 0)
        Me.tvTree.Name = "tvTree"
        Me.tvTree.ShowNodeToolTips = True
        Me.tvTree.Size = New System.Drawing.Size(254, 435)
        Me.tvTree.TabIndex = 1
        '
        'frmExplorer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(573, 506)
        Me.Controls.Add(Me.splcMain)
        Me.Controls.Add(Me.ssMain)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.msMain)
        Me.DoubleBuffered = True
        Me.MainMenuStrip = Me.msMain
        Me.MinimumSize = New System.Drawing.Size(581, 540)
        Me.Name = "frmExplorer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        Me.splcMain.Panel1.ResumeLayout(False)
        Me.splcMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents splcMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tvTree As Agora.Needle.NeedleTreeView
End Class
