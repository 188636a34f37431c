<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QueryDefinitionForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DefaultReferenceProvider2 As DefaultReferenceProvider = New DefaultReferenceProvider
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.tbpQuerySql = New System.Windows.Forms.TabPage
        Me.ucQuerySql = New QuerySqlControl
        Me.tbpQuery = New System.Windows.Forms.TabPage
        Me.ucQueryDefinition = New QueryDefinitionControl
        Me.tabQuery = New System.Windows.Forms.TabControl
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.tbpQuerySql.SuspendLayout()
        Me.tbpQuery.SuspendLayout()
        Me.tabQuery.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(498, 533)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(85, 29)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Tag = "@OK&"
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(589, 533)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(85, 29)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Tag = "@CANCEL&"
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'imgList
        '
        Me.imgList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbpQuerySql
        '
        Me.tbpQuerySql.Controls.Add(Me.ucQuerySql)
        Me.tbpQuerySql.Location = New System.Drawing.Point(4, 22)
        Me.tbpQuerySql.Name = "tbpQuerySql"
        Me.tbpQuerySql.Size = New System.Drawing.Size(664, 502)
        Me.tbpQuerySql.TabIndex = 1
        Me.tbpQuerySql.Tag = "@SQL& &-"
        Me.tbpQuerySql.Text = "SQL"
        Me.tbpQuerySql.UseVisualStyleBackColor = True
        '
        'ucQuerySql
        '
        Me.ucQuerySql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucQuerySql.Location = New System.Drawing.Point(0, 0)
        Me.ucQuerySql.Name = "ucQuerySql"
        Me.ucQuerySql.Size = New System.Drawing.Size(664, 502)
        Me.ucQuerySql.TabIndex = 0
        '
        'tbpQuery
        '
        Me.tbpQuery.Controls.Add(Me.ucQueryDefinition)
        Me.tbpQuery.Location = New System.Drawing.Point(4, 22)
        Me.tbpQuery.Name = "tbpQuery"
        Me.tbpQuery.Size = New System.Drawing.Size(664, 502)
        Me.tbpQuery.TabIndex = 0
        Me.tbpQuery.Tag = "@QUERY"
        Me.tbpQuery.Text = "Query"
        Me.tbpQuery.UseVisualStyleBackColor = True
        '
        'ucQueryDefinition
        '
        Me.ucQueryDefinition.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ucQueryDefinition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucQueryDefinition.Location = New System.Drawing.Point(0, 0)
        Me.ucQueryDefinition.Margin = New System.Windows.Forms.Padding(0)
        Me.ucQueryDefinition.Name = "ucQueryDefinition"
        Me.ucQueryDefinition.ReferenceProvider = DefaultReferenceProvider2
        Me.ucQueryDefinition.Size = New System.Drawing.Size(664, 502)
        Me.ucQueryDefinition.TabIndex = 0
        '
        'tabQuery
        '
        Me.tabQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabQuery.Controls.Add(Me.tbpQuery)
        Me.tabQuery.Controls.Add(Me.tbpQuerySql)
        Me.tabQuery.Location = New System.Drawing.Point(3, 3)
        Me.tabQuery.Name = "tabQuery"
        Me.tabQuery.SelectedIndex = 0
        Me.tabQuery.Size = New System.Drawing.Size(672, 528)
        Me.tabQuery.TabIndex = 1
        Me.tabQuery.Tag = ""
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(407, 533)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(85, 29)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Tag = "@HELP&"
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'QueryDefinitionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 566)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.tabQuery)
        Me.MinimumSize = New System.Drawing.Size(685, 600)
        Me.Name = "QueryDefinitionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Query Definition"
        Me.tbpQuerySql.ResumeLayout(False)
        Me.tbpQuery.ResumeLayout(False)
        Me.tabQuery.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents tbpQuerySql As System.Windows.Forms.TabPage
    Friend WithEvents tbpQuery As System.Windows.Forms.TabPage
    Friend WithEvents tabQuery As System.Windows.Forms.TabControl
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ucQueryDefinition As QueryDefinitionControl
    Friend WithEvents ucQuerySql As QuerySqlControl
End Class
