Partial Class frmLookup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents TreeLookupList As System.Windows.Forms.TreeView
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblFilterCode As System.Windows.Forms.Label
    Friend WithEvents lvLookupList As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLookup))
        Me.lvLookupList = New System.Windows.Forms.ListView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmCancel = New System.Windows.Forms.Button
        Me.TreeLookupList = New System.Windows.Forms.TreeView
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblFilterCode = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lvLookupList
        '
        Me.lvLookupList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvLookupList.FullRowSelect = True
        Me.lvLookupList.HideSelection = False
        Me.lvLookupList.Location = New System.Drawing.Point(11, 23)
        Me.lvLookupList.Name = "lvLookupList"
        Me.lvLookupList.Size = New System.Drawing.Size(461, 231)
        Me.lvLookupList.TabIndex = 4
        Me.lvLookupList.UseCompatibleStateImageBehavior = False
        Me.lvLookupList.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmCancel
        '
        Me.cmCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmCancel.Location = New System.Drawing.Point(360, 260)
        Me.cmCancel.Name = "cmCancel"
        Me.cmCancel.Size = New System.Drawing.Size(112, 24)
        Me.cmCancel.TabIndex = 6
        Me.cmCancel.Tag = "@CANCEL&"
        Me.cmCancel.Text = "&Cancel"
        '
        'TreeLookupList
        '
        Me.TreeLookupList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeLookupList.FullRowSelect = True
        Me.TreeLookupList.HideSelection = False
        Me.TreeLookupList.Location = New System.Drawing.Point(11, 23)
        Me.TreeLookupList.Name = "TreeLookupList"
        Me.TreeLookupList.Size = New System.Drawing.Size(461, 231)
        Me.TreeLookupList.TabIndex = 7
        Me.TreeLookupList.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(246, 260)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(112, 24)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Tag = "@OK&"
        Me.cmdOK.Text = "&OK"
        '
        'lblFilterCode
        '
        Me.lblFilterCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFilterCode.AutoSize = True
        Me.lblFilterCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilterCode.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblFilterCode.Location = New System.Drawing.Point(8, 4)
        Me.lblFilterCode.Name = "lblFilterCode"
        Me.lblFilterCode.Size = New System.Drawing.Size(0, 13)
        Me.lblFilterCode.TabIndex = 9
        '
        'frmLookup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(482, 296)
        Me.Controls.Add(Me.lblFilterCode)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TreeLookupList)
        Me.Controls.Add(Me.cmCancel)
        Me.Controls.Add(Me.lvLookupList)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLookup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lookup Product"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
