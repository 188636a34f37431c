<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HierarchyLookupForm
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
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HierarchyLookupForm))
            Me.trSelection = New System.Windows.Forms.TreeView
            Me.cmOK = New System.Windows.Forms.Button
            Me.cmCancel = New System.Windows.Forms.Button
            Me.LbFilterValue = New System.Windows.Forms.Label
            Me.SuspendLayout()
            '
            'trSelection
            '
            Me.trSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.trSelection.Location = New System.Drawing.Point(12, 29)
            Me.trSelection.Name = "trSelection"
            Me.trSelection.Size = New System.Drawing.Size(394, 448)
            Me.trSelection.TabIndex = 31
            '
            'cmOK
            '
            Me.cmOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmOK.Location = New System.Drawing.Point(413, 30)
            Me.cmOK.Name = "cmOK"
            Me.cmOK.Size = New System.Drawing.Size(112, 25)
            Me.cmOK.TabIndex = 32
            Me.cmOK.Tag = "@OK&"
            Me.cmOK.Text = "&OK"
            Me.cmOK.UseVisualStyleBackColor = True
            '
            'cmCancel
            '
            Me.cmCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmCancel.Location = New System.Drawing.Point(412, 61)
            Me.cmCancel.Name = "cmCancel"
            Me.cmCancel.Size = New System.Drawing.Size(113, 26)
            Me.cmCancel.TabIndex = 33
            Me.cmCancel.Tag = "@CANCEL&"
            Me.cmCancel.Text = "&Cancel"
            Me.cmCancel.UseVisualStyleBackColor = True
            '
            'LbFilterValue
            '
            Me.LbFilterValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.LbFilterValue.AutoSize = True
            Me.LbFilterValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.LbFilterValue.ForeColor = System.Drawing.Color.Navy
            Me.LbFilterValue.Location = New System.Drawing.Point(12, 9)
            Me.LbFilterValue.Name = "LbFilterValue"
            Me.LbFilterValue.Size = New System.Drawing.Size(67, 13)
            Me.LbFilterValue.TabIndex = 34
            Me.LbFilterValue.Text = "FilterValue"
            '
            'HierarchyLookupForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(529, 489)
            Me.Controls.Add(Me.LbFilterValue)
            Me.Controls.Add(Me.cmCancel)
            Me.Controls.Add(Me.cmOK)
            Me.Controls.Add(Me.trSelection)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "fmHierarchyLookup"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "fmHierarchyLookup"
            Me.ResumeLayout(False)
            Me.PerformLayout()

      End Sub
      Friend WithEvents trSelection As System.Windows.Forms.TreeView
      Friend WithEvents cmOK As System.Windows.Forms.Button
      Friend WithEvents cmCancel As System.Windows.Forms.Button
      Friend WithEvents LbFilterValue As System.Windows.Forms.Label
End Class
