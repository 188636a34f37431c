Namespace Sample2
Partial Class MainMenu
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainMenu))
        Me.cmSample1 = New System.Windows.Forms.Button()
        Me.cmSample2 = New System.Windows.Forms.Button()
        Me.cmSample3 = New System.Windows.Forms.Button()
        Me.cmSessionStart = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmSessionEnd = New System.Windows.Forms.Button()
        Me.txSessionID = New System.Windows.Forms.TextBox()
        Me.lbSessionID = New System.Windows.Forms.Label()
        Me.cmSample4 = New System.Windows.Forms.Button()
        Me.cmSample5 = New System.Windows.Forms.Button()
        Me.gbSamples = New System.Windows.Forms.GroupBox()
        Me.cmSample6 = New System.Windows.Forms.Button()
        Me.gbSession = New System.Windows.Forms.GroupBox()
        Me.lbTestBusinessUnit = New System.Windows.Forms.Label()
        Me.TxTestBusinessUnit = New System.Windows.Forms.TextBox()
        Me.LbVersionBuild = New System.Windows.Forms.Label()
        Me.cmTest1 = New System.Windows.Forms.Button()
        Me.cmTest2 = New System.Windows.Forms.Button()
        Me.cbWebServiceURL = New System.Windows.Forms.ComboBox()
        Me.lbWebServiceURL = New System.Windows.Forms.Label()
        Me.gbSamples.SuspendLayout()
        Me.gbSession.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmSample1
        '
        Me.cmSample1.Location = New System.Drawing.Point(24, 24)
        Me.cmSample1.Name = "cmSample1"
        Me.cmSample1.Size = New System.Drawing.Size(264, 32)
        Me.cmSample1.TabIndex = 0
        Me.cmSample1.Text = "  1 / Basic Overview"
        Me.cmSample1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmSample2
        '
        Me.cmSample2.Location = New System.Drawing.Point(24, 64)
        Me.cmSample2.Name = "cmSample2"
        Me.cmSample2.Size = New System.Drawing.Size(264, 32)
        Me.cmSample2.TabIndex = 1
        Me.cmSample2.Text = "  2 / Tables"
        Me.cmSample2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmSample3
        '
        Me.cmSample3.Location = New System.Drawing.Point(24, 104)
        Me.cmSample3.Name = "cmSample3"
        Me.cmSample3.Size = New System.Drawing.Size(264, 32)
        Me.cmSample3.TabIndex = 2
        Me.cmSample3.Text = "  3 / Selection Tree"
        Me.cmSample3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmSessionStart
        '
        Me.cmSessionStart.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.cmSessionStart.ImageIndex = 0
        Me.cmSessionStart.ImageList = Me.ImageList1
        Me.cmSessionStart.Location = New System.Drawing.Point(8, 104)
        Me.cmSessionStart.Name = "cmSessionStart"
        Me.cmSessionStart.Size = New System.Drawing.Size(248, 32)
        Me.cmSessionStart.TabIndex = 12
        Me.cmSessionStart.Text = "Start Session"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'cmSessionEnd
        '
        Me.cmSessionEnd.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmSessionEnd.ImageIndex = 1
        Me.cmSessionEnd.ImageList = Me.ImageList1
        Me.cmSessionEnd.Location = New System.Drawing.Point(8, 200)
        Me.cmSessionEnd.Name = "cmSessionEnd"
        Me.cmSessionEnd.Size = New System.Drawing.Size(248, 32)
        Me.cmSessionEnd.TabIndex = 15
        Me.cmSessionEnd.Text = "End Session"
        '
        'txSessionID
        '
        Me.txSessionID.Location = New System.Drawing.Point(8, 160)
        Me.txSessionID.Name = "txSessionID"
        Me.txSessionID.Size = New System.Drawing.Size(208, 20)
        Me.txSessionID.TabIndex = 17
        '
        'lbSessionID
        '
        Me.lbSessionID.AutoSize = True
        Me.lbSessionID.Location = New System.Drawing.Point(8, 144)
        Me.lbSessionID.Name = "lbSessionID"
        Me.lbSessionID.Size = New System.Drawing.Size(58, 13)
        Me.lbSessionID.TabIndex = 16
        Me.lbSessionID.Text = "Session ID"
        '
        'cmSample4
        '
        Me.cmSample4.Location = New System.Drawing.Point(24, 144)
        Me.cmSample4.Name = "cmSample4"
        Me.cmSample4.Size = New System.Drawing.Size(264, 32)
        Me.cmSample4.TabIndex = 18
        Me.cmSample4.Text = "  4 / Mandatory Filters"
        Me.cmSample4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmSample5
        '
        Me.cmSample5.Location = New System.Drawing.Point(24, 192)
        Me.cmSample5.Name = "cmSample5"
        Me.cmSample5.Size = New System.Drawing.Size(264, 32)
        Me.cmSample5.TabIndex = 19
        Me.cmSample5.Text = "  5 / Lookups"
        Me.cmSample5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'gbSamples
        '
        Me.gbSamples.Controls.Add(Me.cmSample6)
        Me.gbSamples.Controls.Add(Me.cmSample5)
        Me.gbSamples.Controls.Add(Me.cmSample4)
        Me.gbSamples.Controls.Add(Me.cmSample1)
        Me.gbSamples.Controls.Add(Me.cmSample2)
        Me.gbSamples.Controls.Add(Me.cmSample3)
        Me.gbSamples.Location = New System.Drawing.Point(320, 16)
        Me.gbSamples.Name = "gbSamples"
        Me.gbSamples.Size = New System.Drawing.Size(312, 304)
        Me.gbSamples.TabIndex = 20
        Me.gbSamples.TabStop = False
        Me.gbSamples.Text = "Samples"
        '
        'cmSample6
        '
        Me.cmSample6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmSample6.Location = New System.Drawing.Point(24, 232)
        Me.cmSample6.Name = "cmSample6"
        Me.cmSample6.Size = New System.Drawing.Size(264, 32)
        Me.cmSample6.TabIndex = 20
        Me.cmSample6.Text = "   6 / Languages and Localisation"
        Me.cmSample6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'gbSession
        '
        Me.gbSession.Controls.Add(Me.lbTestBusinessUnit)
        Me.gbSession.Controls.Add(Me.TxTestBusinessUnit)
        Me.gbSession.Controls.Add(Me.LbVersionBuild)
        Me.gbSession.Controls.Add(Me.cmTest1)
        Me.gbSession.Controls.Add(Me.cmTest2)
        Me.gbSession.Controls.Add(Me.cbWebServiceURL)
        Me.gbSession.Controls.Add(Me.lbWebServiceURL)
        Me.gbSession.Controls.Add(Me.cmSessionStart)
        Me.gbSession.Controls.Add(Me.txSessionID)
        Me.gbSession.Controls.Add(Me.lbSessionID)
        Me.gbSession.Controls.Add(Me.cmSessionEnd)
        Me.gbSession.Location = New System.Drawing.Point(8, 16)
        Me.gbSession.Name = "gbSession"
        Me.gbSession.Size = New System.Drawing.Size(304, 304)
        Me.gbSession.TabIndex = 21
        Me.gbSession.TabStop = False
        Me.gbSession.Text = "Sesssion"
        '
        'lbTestBusinessUnit
        '
        Me.lbTestBusinessUnit.AutoSize = True
        Me.lbTestBusinessUnit.Location = New System.Drawing.Point(8, 240)
        Me.lbTestBusinessUnit.Name = "lbTestBusinessUnit"
        Me.lbTestBusinessUnit.Size = New System.Drawing.Size(101, 13)
        Me.lbTestBusinessUnit.TabIndex = 28
        Me.lbTestBusinessUnit.Text = "Test Busniness Unit"
        '
        'TxTestBusinessUnit
        '
        Me.TxTestBusinessUnit.Location = New System.Drawing.Point(7, 256)
        Me.TxTestBusinessUnit.Name = "TxTestBusinessUnit"
        Me.TxTestBusinessUnit.Size = New System.Drawing.Size(59, 20)
        Me.TxTestBusinessUnit.TabIndex = 27
        '
        'LbVersionBuild
        '
        Me.LbVersionBuild.AutoSize = True
        Me.LbVersionBuild.Location = New System.Drawing.Point(8, 72)
        Me.LbVersionBuild.Name = "LbVersionBuild"
        Me.LbVersionBuild.Size = New System.Drawing.Size(122, 13)
        Me.LbVersionBuild.TabIndex = 26
        Me.LbVersionBuild.Text = "Web Service Version ??"
        '
        'cmTest1
        '
        Me.cmTest1.Location = New System.Drawing.Point(122, 266)
        Me.cmTest1.Name = "cmTest1"
        Me.cmTest1.Size = New System.Drawing.Size(86, 32)
        Me.cmTest1.TabIndex = 22
        Me.cmTest1.Text = "Misc Tests 1"
        Me.cmTest1.Visible = False
        '
        'cmTest2
        '
        Me.cmTest2.Location = New System.Drawing.Point(214, 266)
        Me.cmTest2.Name = "cmTest2"
        Me.cmTest2.Size = New System.Drawing.Size(84, 32)
        Me.cmTest2.TabIndex = 21
        Me.cmTest2.Text = "Misc Test 2"
        '
        'cbWebServiceURL
        '
        Me.cbWebServiceURL.Location = New System.Drawing.Point(8, 48)
        Me.cbWebServiceURL.Name = "cbWebServiceURL"
        Me.cbWebServiceURL.Size = New System.Drawing.Size(288, 21)
        Me.cbWebServiceURL.TabIndex = 20
        '
        'lbWebServiceURL
        '
        Me.lbWebServiceURL.Location = New System.Drawing.Point(8, 24)
        Me.lbWebServiceURL.Name = "lbWebServiceURL"
        Me.lbWebServiceURL.Size = New System.Drawing.Size(257, 16)
        Me.lbWebServiceURL.TabIndex = 18
        Me.lbWebServiceURL.Text = "Web Service Url or Local connection"
        '
        'MainMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(648, 334)
        Me.Controls.Add(Me.gbSession)
        Me.Controls.Add(Me.gbSamples)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MainMenu"
        Me.Text = "EIF Services GATEWAY Samples"
        Me.gbSamples.ResumeLayout(False)
        Me.gbSession.ResumeLayout(False)
        Me.gbSession.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents cmSample1 As System.Windows.Forms.Button
    Friend WithEvents cmSample2 As System.Windows.Forms.Button
    Friend WithEvents cmSample3 As System.Windows.Forms.Button
    Friend WithEvents cmSessionStart As System.Windows.Forms.Button
    Friend WithEvents cmSessionEnd As System.Windows.Forms.Button
    Friend WithEvents txSessionID As System.Windows.Forms.TextBox
    Friend WithEvents lbSessionID As System.Windows.Forms.Label
    Friend WithEvents cmSample4 As System.Windows.Forms.Button
    Friend WithEvents cmSample5 As System.Windows.Forms.Button
    Friend WithEvents gbSamples As System.Windows.Forms.GroupBox
    Friend WithEvents gbSession As System.Windows.Forms.GroupBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lbWebServiceURL As System.Windows.Forms.Label
    Friend WithEvents cmSample6 As System.Windows.Forms.Button
    Friend WithEvents cbWebServiceURL As System.Windows.Forms.ComboBox
    Friend WithEvents cmTest2 As System.Windows.Forms.Button
    Friend WithEvents LbVersionBuild As System.Windows.Forms.Label
    Friend WithEvents lbTestBusinessUnit As System.Windows.Forms.Label
    Friend WithEvents TxTestBusinessUnit As System.Windows.Forms.TextBox
    Friend WithEvents cmTest1 As System.Windows.Forms.Button
End Class
End Namespace
