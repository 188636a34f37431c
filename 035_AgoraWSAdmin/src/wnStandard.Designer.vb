<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnStandard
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

    Friend WithEvents cmRefresh As System.Windows.Forms.Button
    Friend WithEvents lvSessions As System.Windows.Forms.ListView
    Friend WithEvents lvState As System.Windows.Forms.ListView
    Friend WithEvents cmSettings As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmRestartServer As System.Windows.Forms.Button
    Friend WithEvents cmFentenoUpdates As System.Windows.Forms.Button
    Friend WithEvents lvWorkers As System.Windows.Forms.ListView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wnStandard))
        Me.lvSessions = New System.Windows.Forms.ListView
        Me.cmRefresh = New System.Windows.Forms.Button
        Me.lvState = New System.Windows.Forms.ListView
        Me.lvWorkers = New System.Windows.Forms.ListView
        Me.cmSettings = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmRestartServer = New System.Windows.Forms.Button
        Me.cmFentenoUpdates = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvSessions
        '
        Me.lvSessions.AllowColumnReorder = True
        Me.lvSessions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSessions.FullRowSelect = True
        Me.lvSessions.GridLines = True
        Me.lvSessions.Location = New System.Drawing.Point(8, 346)
        Me.lvSessions.Name = "lvSessions"
        Me.lvSessions.Size = New System.Drawing.Size(600, 192)
        Me.lvSessions.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvSessions.TabIndex = 4
        Me.lvSessions.UseCompatibleStateImageBehavior = False
        Me.lvSessions.View = System.Windows.Forms.View.Details
        '
        'cmRefresh
        '
        Me.cmRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmRefresh.Location = New System.Drawing.Point(473, 544)
        Me.cmRefresh.Name = "cmRefresh"
        Me.cmRefresh.Size = New System.Drawing.Size(136, 24)
        Me.cmRefresh.TabIndex = 5
        Me.cmRefresh.Text = "&Refresh"
        '
        'lvState
        '
        Me.lvState.AllowColumnReorder = True
        Me.lvState.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvState.FullRowSelect = True
        Me.lvState.Location = New System.Drawing.Point(8, 25)
        Me.lvState.Name = "lvState"
        Me.lvState.Size = New System.Drawing.Size(600, 147)
        Me.lvState.TabIndex = 6
        Me.lvState.UseCompatibleStateImageBehavior = False
        Me.lvState.View = System.Windows.Forms.View.Details
        '
        'lvWorkers
        '
        Me.lvWorkers.AllowColumnReorder = True
        Me.lvWorkers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvWorkers.FullRowSelect = True
        Me.lvWorkers.GridLines = True
        Me.lvWorkers.Location = New System.Drawing.Point(8, 196)
        Me.lvWorkers.Name = "lvWorkers"
        Me.lvWorkers.Size = New System.Drawing.Size(600, 126)
        Me.lvWorkers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvWorkers.TabIndex = 7
        Me.lvWorkers.UseCompatibleStateImageBehavior = False
        Me.lvWorkers.View = System.Windows.Forms.View.Details
        '
        'cmSettings
        '
        Me.cmSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmSettings.Location = New System.Drawing.Point(344, 544)
        Me.cmSettings.Name = "cmSettings"
        Me.cmSettings.Size = New System.Drawing.Size(123, 24)
        Me.cmSettings.TabIndex = 8
        Me.cmSettings.Text = "&Settings"
        Me.cmSettings.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "General"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(5, 180)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Thread Status"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 330)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Session Status"
        '
        'cmRestartServer
        '
        Me.cmRestartServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmRestartServer.Location = New System.Drawing.Point(8, 544)
        Me.cmRestartServer.Name = "cmRestartServer"
        Me.cmRestartServer.Size = New System.Drawing.Size(133, 24)
        Me.cmRestartServer.TabIndex = 12
        Me.cmRestartServer.Text = "Restart Server"
        Me.cmRestartServer.UseVisualStyleBackColor = True
        '
        'cmFentenoUpdates
        '
        Me.cmFentenoUpdates.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmFentenoUpdates.Location = New System.Drawing.Point(215, 544)
        Me.cmFentenoUpdates.Name = "cmFentenoUpdates"
        Me.cmFentenoUpdates.Size = New System.Drawing.Size(123, 23)
        Me.cmFentenoUpdates.TabIndex = 13
        Me.cmFentenoUpdates.Text = "Updates"
        Me.cmFentenoUpdates.UseVisualStyleBackColor = True
        '
        'wnStandard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(616, 572)
        Me.Controls.Add(Me.cmFentenoUpdates)
        Me.Controls.Add(Me.cmRestartServer)
        Me.Controls.Add(Me.cmSettings)
        Me.Controls.Add(Me.lvWorkers)
        Me.Controls.Add(Me.lvState)
        Me.Controls.Add(Me.cmRefresh)
        Me.Controls.Add(Me.lvSessions)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "wnStandard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fenteno Query Services Admin Stats"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
