<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBalanceMethodManager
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
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Test", 0)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Test 2")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBalanceMethodManager))
        Me.lvBalanceMethods = New System.Windows.Forms.ListView
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblInstruction = New System.Windows.Forms.Label
        Me.grbEffect = New System.Windows.Forms.GroupBox
        Me.lblEffectMessage = New System.Windows.Forms.Label
        Me.grbEffect.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvBalanceMethods
        '
        Me.lvBalanceMethods.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvBalanceMethods.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8})
        Me.lvBalanceMethods.FullRowSelect = True
        Me.lvBalanceMethods.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvBalanceMethods.HideSelection = False
        Me.lvBalanceMethods.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem2, ListViewItem3})
        Me.lvBalanceMethods.Location = New System.Drawing.Point(12, 52)
        Me.lvBalanceMethods.MultiSelect = False
        Me.lvBalanceMethods.Name = "lvBalanceMethods"
        Me.lvBalanceMethods.ShowGroups = False
        Me.lvBalanceMethods.ShowItemToolTips = True
        Me.lvBalanceMethods.Size = New System.Drawing.Size(279, 77)
        Me.lvBalanceMethods.SmallImageList = Me.ImageList1
        Me.lvBalanceMethods.TabIndex = 1
        Me.lvBalanceMethods.UseCompatibleStateImageBehavior = False
        Me.lvBalanceMethods.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Tag = "@BAL_METHOD"
        Me.ColumnHeader8.Text = "Balance Method"
        Me.ColumnHeader8.Width = 265
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "arrow_right_green.ico")
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(11, 251)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(88, 32)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Tag = "@HELP&"
        Me.cmdHelp.Text = "Help"
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdApply.Location = New System.Drawing.Point(203, 251)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(88, 32)
        Me.cmdApply.TabIndex = 5
        Me.cmdApply.Tag = "@APPLY&"
        Me.cmdApply.Text = "&Apply"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(107, 251)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 32)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Tag = "@CLOSE&"
        Me.cmdClose.Text = "Close"
        '
        'lblInstruction
        '
        Me.lblInstruction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInstruction.Location = New System.Drawing.Point(12, 9)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(279, 32)
        Me.lblInstruction.TabIndex = 0
        Me.lblInstruction.Text = "lblInstruction"
        '
        'grbEffect
        '
        Me.grbEffect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbEffect.Controls.Add(Me.lblEffectMessage)
        Me.grbEffect.Location = New System.Drawing.Point(12, 135)
        Me.grbEffect.Name = "grbEffect"
        Me.grbEffect.Size = New System.Drawing.Size(278, 104)
        Me.grbEffect.TabIndex = 2
        Me.grbEffect.TabStop = False
        Me.grbEffect.Tag = "@EFFECTS"
        Me.grbEffect.Text = "Effect"
        '
        'lblEffectMessage
        '
        Me.lblEffectMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEffectMessage.ForeColor = System.Drawing.Color.Red
        Me.lblEffectMessage.Location = New System.Drawing.Point(6, 14)
        Me.lblEffectMessage.Name = "lblEffectMessage"
        Me.lblEffectMessage.Size = New System.Drawing.Size(266, 83)
        Me.lblEffectMessage.TabIndex = 0
        Me.lblEffectMessage.Text = "WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW"
        Me.lblEffectMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmBalanceMethodManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(303, 295)
        Me.Controls.Add(Me.lblInstruction)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lvBalanceMethods)
        Me.Controls.Add(Me.grbEffect)
        Me.MinimumSize = New System.Drawing.Size(311, 329)
        Me.Name = "frmBalanceMethodManager"
        Me.Text = "frmBalanceMethodManager"
        Me.grbEffect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvBalanceMethods As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents grbEffect As System.Windows.Forms.GroupBox
    Public WithEvents lblEffectMessage As System.Windows.Forms.Label
End Class
