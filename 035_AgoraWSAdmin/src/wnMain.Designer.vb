Partial Public Class wnMain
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
    Friend WithEvents cmConnect As System.Windows.Forms.Button
    Friend WithEvents cbWebServiceURL As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wnMain))
        Me.cmConnect = New System.Windows.Forms.Button
        Me.cbWebServiceURL = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmConnect
        '
        Me.cmConnect.Location = New System.Drawing.Point(280, 64)
        Me.cmConnect.Name = "cmConnect"
        Me.cmConnect.Size = New System.Drawing.Size(136, 24)
        Me.cmConnect.TabIndex = 22
        Me.cmConnect.Text = "Connect"
        '
        'cbWebServiceURL
        '
        Me.cbWebServiceURL.Location = New System.Drawing.Point(16, 32)
        Me.cbWebServiceURL.Name = "cbWebServiceURL"
        Me.cbWebServiceURL.Size = New System.Drawing.Size(400, 21)
        Me.cbWebServiceURL.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Web Service Url"
        '
        'wnMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(427, 99)
        Me.Controls.Add(Me.cbWebServiceURL)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmConnect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "wnMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fenteno Query Services Admin"
        Me.ResumeLayout(False)

    End Sub

End Class
