<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuerySqlControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.splMain = New System.Windows.Forms.SplitContainer()
        Me.rtbQuerySql = New System.Windows.Forms.RichTextBox()
        Me.lblError = New System.Windows.Forms.Label()
        Me.dgvResult = New System.Windows.Forms.DataGridView()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Name = "splMain"
        Me.splMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.splMain.Panel1.Controls.Add(Me.rtbQuerySql)
        Me.splMain.Panel1.Controls.Add(Me.lblError)
        Me.splMain.Panel2.Controls.Add(Me.dgvResult)
        Me.splMain.Size = New System.Drawing.Size(664, 502)
        Me.splMain.SplitterDistance = 250
        Me.splMain.TabIndex = 0
        '
        'rtbQuerySql
        '
        Me.rtbQuerySql.AcceptsTab = True
        Me.rtbQuerySql.DetectUrls = False
        Me.rtbQuerySql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbQuerySql.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.rtbQuerySql.Location = New System.Drawing.Point(0, 0)
        Me.rtbQuerySql.Name = "rtbQuerySql"
        Me.rtbQuerySql.Size = New System.Drawing.Size(664, 230)
        Me.rtbQuerySql.TabIndex = 0
        Me.rtbQuerySql.Text = ""
        Me.rtbQuerySql.WordWrap = False
        '
        'lblError
        '
        Me.lblError.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(0, 230)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(664, 20)
        Me.lblError.TabIndex = 1
        Me.lblError.Visible = False
        '
        'dgvResult
        '
        Me.dgvResult.AllowUserToAddRows = False
        Me.dgvResult.AllowUserToDeleteRows = False
        Me.dgvResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvResult.Location = New System.Drawing.Point(0, 0)
        Me.dgvResult.Name = "dgvResult"
        Me.dgvResult.ReadOnly = True
        Me.dgvResult.Size = New System.Drawing.Size(664, 248)
        Me.dgvResult.TabIndex = 0
        '
        'QuerySqlControl
        '
        Me.Controls.Add(Me.splMain)
        Me.Name = "QuerySqlControl"
        Me.Size = New System.Drawing.Size(664, 502)
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel2.ResumeLayout(False)
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splMain.ResumeLayout(False)
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents splMain As System.Windows.Forms.SplitContainer
    Friend WithEvents rtbQuerySql As System.Windows.Forms.RichTextBox
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents dgvResult As System.Windows.Forms.DataGridView

End Class
