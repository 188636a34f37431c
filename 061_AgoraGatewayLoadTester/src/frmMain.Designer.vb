Partial Class frmMain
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

    ' ** Controls to define and control running Threads
    Friend WithEvents CkLogonMode As System.Windows.Forms.CheckBox
    Friend WithEvents CkSessionMode As System.Windows.Forms.CheckBox


    Friend WithEvents ckShowProgressBar As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txThreadCount As System.Windows.Forms.TextBox
    Friend WithEvents cmStartThreads As System.Windows.Forms.Button
    Friend WithEvents LbRate As System.Windows.Forms.Label
    Friend WithEvents cmStopThread As System.Windows.Forms.Button
    Friend WithEvents CkMinimizeThreadWindows As System.Windows.Forms.CheckBox
    Friend WithEvents cmRefreshLog As System.Windows.Forms.Button
    Friend WithEvents lvLog As System.Windows.Forms.ListView
    Friend WithEvents cmLoadQueryFile As System.Windows.Forms.Button
    Friend WithEvents cmClear As System.Windows.Forms.Button
    Friend WithEvents cmSaveQueryFile As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmDeleteCounters As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents gbSession As System.Windows.Forms.GroupBox
    Friend WithEvents cbWebServiceURL As System.Windows.Forms.ComboBox
    Friend WithEvents lbWebServiceURL As System.Windows.Forms.Label
    Friend WithEvents cmSessionStart As System.Windows.Forms.Button
    Friend WithEvents txSessionID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmSessionEnd As System.Windows.Forms.Button
    Friend WithEvents TxQuery1 As System.Windows.Forms.TextBox
    Friend WithEvents TxQuery2 As System.Windows.Forms.TextBox
    Friend WithEvents TxQuery3 As System.Windows.Forms.TextBox
    Friend WithEvents TxQuery4 As System.Windows.Forms.TextBox
    Friend WithEvents cmStart As System.Windows.Forms.Button
    Friend WithEvents cmStop As System.Windows.Forms.Button
    Friend WithEvents TxDelay As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LbStats As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pcRefresh As System.Windows.Forms.PictureBox
    Friend WithEvents LbChange As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txPageDelay As System.Windows.Forms.TextBox
    Friend WithEvents pgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents LbRateRecords As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TxUserCode As System.Windows.Forms.TextBox
    Friend WithEvents TxUserPassword As System.Windows.Forms.TextBox
    Friend WithEvents LbUserPassword As System.Windows.Forms.Label
    Friend WithEvents LbUserCode As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TxQuery5 As System.Windows.Forms.TextBox
    Friend WithEvents TxQuery6 As System.Windows.Forms.TextBox
    Private WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SSTab1 As System.Windows.Forms.TabControl
    Friend WithEvents ckQueryEnabled1 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled2 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled3 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled4 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled5 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled6 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents ckQueryEnabled7 As System.Windows.Forms.CheckBox
    Friend WithEvents TxQuery7 As System.Windows.Forms.TextBox
    Friend WithEvents ckQueryEnabled8 As System.Windows.Forms.CheckBox
    Friend WithEvents TxQuery8 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmPing As System.Windows.Forms.Button
    Friend WithEvents TxPingSize As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GpParms As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txParm3 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LbParm1 As System.Windows.Forms.Label
    Friend WithEvents txParm2 As System.Windows.Forms.TextBox
    Friend WithEvents TxParm1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TxParm5 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TxParm4 As System.Windows.Forms.TextBox
    Friend WithEvents txPageDelayIfNotReady As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LbPingResults As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.LbRate = New System.Windows.Forms.Label()
        Me.pcRefresh = New System.Windows.Forms.PictureBox()
        Me.LbRateRecords = New System.Windows.Forms.Label()
        Me.txPageDelay = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LbChange = New System.Windows.Forms.Label()
        Me.LbStats = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxDelay = New System.Windows.Forms.TextBox()
        Me.cmStop = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmStart = New System.Windows.Forms.Button()
        Me.gbSession = New System.Windows.Forms.GroupBox()
        Me.LbUserCode = New System.Windows.Forms.Label()
        Me.LbUserPassword = New System.Windows.Forms.Label()
        Me.TxUserPassword = New System.Windows.Forms.TextBox()
        Me.TxUserCode = New System.Windows.Forms.TextBox()
        Me.cbWebServiceURL = New System.Windows.Forms.ComboBox()
        Me.lbWebServiceURL = New System.Windows.Forms.Label()
        Me.cmSessionStart = New System.Windows.Forms.Button()
        Me.txSessionID = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmSessionEnd = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled1 = New System.Windows.Forms.CheckBox()
        Me.TxQuery1 = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled2 = New System.Windows.Forms.CheckBox()
        Me.TxQuery2 = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled3 = New System.Windows.Forms.CheckBox()
        Me.TxQuery3 = New System.Windows.Forms.TextBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled4 = New System.Windows.Forms.CheckBox()
        Me.TxQuery4 = New System.Windows.Forms.TextBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled5 = New System.Windows.Forms.CheckBox()
        Me.TxQuery5 = New System.Windows.Forms.TextBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled6 = New System.Windows.Forms.CheckBox()
        Me.TxQuery6 = New System.Windows.Forms.TextBox()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled7 = New System.Windows.Forms.CheckBox()
        Me.TxQuery7 = New System.Windows.Forms.TextBox()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled8 = New System.Windows.Forms.CheckBox()
        Me.TxQuery8 = New System.Windows.Forms.TextBox()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.cmDeleteCounters = New System.Windows.Forms.Button()
        Me.CkMinimizeThreadWindows = New System.Windows.Forms.CheckBox()
        Me.cmStartThreads = New System.Windows.Forms.Button()
        Me.ckShowProgressBar = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txThreadCount = New System.Windows.Forms.TextBox()
        Me.CkLogonMode = New System.Windows.Forms.CheckBox()
        Me.CkSessionMode = New System.Windows.Forms.CheckBox()
        Me.txPageDelayIfNotReady = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GpParms = New System.Windows.Forms.GroupBox()
        Me.cmSaveQueryFile = New System.Windows.Forms.Button()
        Me.cmLoadQueryFile = New System.Windows.Forms.Button()
        Me.cmClear = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TxParm5 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TxParm4 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txParm3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LbParm1 = New System.Windows.Forms.Label()
        Me.txParm2 = New System.Windows.Forms.TextBox()
        Me.TxParm1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LbPingResults = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxPingSize = New System.Windows.Forms.TextBox()
        Me.cmPing = New System.Windows.Forms.Button()
        Me.pgBar = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmStopThread = New System.Windows.Forms.Button()
        Me.cmRefreshLog = New System.Windows.Forms.Button()
        Me.lvLog = New System.Windows.Forms.ListView()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SSTab1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.pcRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSession.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.GpParms.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.TabPage1)
        Me.SSTab1.Controls.Add(Me.TabPage2)
        Me.SSTab1.Controls.Add(Me.TabPage3)
        Me.SSTab1.Controls.Add(Me.TabPage4)
        Me.SSTab1.Controls.Add(Me.TabPage5)
        Me.SSTab1.Controls.Add(Me.TabPage6)
        Me.SSTab1.Controls.Add(Me.TabPage7)
        Me.SSTab1.Controls.Add(Me.TabPage8)
        Me.SSTab1.Controls.Add(Me.TabPage9)
        Me.SSTab1.Controls.Add(Me.TabPage10)
        Me.SSTab1.Location = New System.Drawing.Point(4, 11)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(488, 312)
        Me.SSTab1.TabIndex = 23
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.LbRate)
        Me.TabPage1.Controls.Add(Me.pcRefresh)
        Me.TabPage1.Controls.Add(Me.LbRateRecords)
        Me.TabPage1.Controls.Add(Me.txPageDelay)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.LbChange)
        Me.TabPage1.Controls.Add(Me.LbStats)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.TxDelay)
        Me.TabPage1.Controls.Add(Me.cmStop)
        Me.TabPage1.Controls.Add(Me.cmStart)
        Me.TabPage1.Controls.Add(Me.gbSession)
        Me.TabPage1.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.TabPage1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(480, 286)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Session"
        '
        'LbRate
        '
        Me.LbRate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbRate.Location = New System.Drawing.Point(304, 248)
        Me.LbRate.Name = "LbRate"
        Me.LbRate.Size = New System.Drawing.Size(168, 24)
        Me.LbRate.TabIndex = 36
        Me.LbRate.Text = "xxxx"
        '
        'pcRefresh
        '
        Me.pcRefresh.Image = CType(resources.GetObject("pcRefresh.Image"), System.Drawing.Image)
        Me.pcRefresh.Location = New System.Drawing.Point(408, 192)
        Me.pcRefresh.Name = "pcRefresh"
        Me.pcRefresh.Size = New System.Drawing.Size(48, 48)
        Me.pcRefresh.TabIndex = 31
        Me.pcRefresh.TabStop = False
        Me.pcRefresh.Visible = False
        '
        'LbRateRecords
        '
        Me.LbRateRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbRateRecords.Location = New System.Drawing.Point(304, 224)
        Me.LbRateRecords.Name = "LbRateRecords"
        Me.LbRateRecords.Size = New System.Drawing.Size(168, 16)
        Me.LbRateRecords.TabIndex = 35
        Me.LbRateRecords.Text = "xxxx"
        '
        'txPageDelay
        '
        Me.txPageDelay.Location = New System.Drawing.Point(304, 168)
        Me.txPageDelay.Name = "txPageDelay"
        Me.txPageDelay.Size = New System.Drawing.Size(160, 20)
        Me.txPageDelay.TabIndex = 34
        Me.txPageDelay.Text = "0"
        Me.txPageDelay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(304, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 16)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Page delay in milliseconds"
        '
        'LbChange
        '
        Me.LbChange.ForeColor = System.Drawing.Color.Blue
        Me.LbChange.Location = New System.Drawing.Point(304, 184)
        Me.LbChange.Name = "LbChange"
        Me.LbChange.Size = New System.Drawing.Size(48, 16)
        Me.LbChange.TabIndex = 32
        Me.LbChange.Text = "Label3"
        Me.LbChange.Visible = False
        '
        'LbStats
        '
        Me.LbStats.Location = New System.Drawing.Point(304, 200)
        Me.LbStats.Name = "LbStats"
        Me.LbStats.Size = New System.Drawing.Size(160, 24)
        Me.LbStats.TabIndex = 28
        Me.LbStats.Text = "xxxxx"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(304, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 16)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Query delay in milliseconds"
        '
        'TxDelay
        '
        Me.TxDelay.Location = New System.Drawing.Point(304, 128)
        Me.TxDelay.Name = "TxDelay"
        Me.TxDelay.Size = New System.Drawing.Size(160, 20)
        Me.TxDelay.TabIndex = 26
        Me.TxDelay.Text = "0"
        Me.TxDelay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmStop
        '
        Me.cmStop.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmStop.ImageIndex = 1
        Me.cmStop.ImageList = Me.ImageList1
        Me.cmStop.Location = New System.Drawing.Point(304, 72)
        Me.cmStop.Name = "cmStop"
        Me.cmStop.Size = New System.Drawing.Size(160, 32)
        Me.cmStop.TabIndex = 25
        Me.cmStop.Text = "Stop"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'cmStart
        '
        Me.cmStart.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmStart.ImageIndex = 0
        Me.cmStart.ImageList = Me.ImageList1
        Me.cmStart.Location = New System.Drawing.Point(304, 36)
        Me.cmStart.Name = "cmStart"
        Me.cmStart.Size = New System.Drawing.Size(160, 32)
        Me.cmStart.TabIndex = 24
        Me.cmStart.Text = "Start"
        '
        'gbSession
        '
        Me.gbSession.Controls.Add(Me.LbUserCode)
        Me.gbSession.Controls.Add(Me.LbUserPassword)
        Me.gbSession.Controls.Add(Me.TxUserPassword)
        Me.gbSession.Controls.Add(Me.TxUserCode)
        Me.gbSession.Controls.Add(Me.cbWebServiceURL)
        Me.gbSession.Controls.Add(Me.lbWebServiceURL)
        Me.gbSession.Controls.Add(Me.cmSessionStart)
        Me.gbSession.Controls.Add(Me.txSessionID)
        Me.gbSession.Controls.Add(Me.Label1)
        Me.gbSession.Controls.Add(Me.cmSessionEnd)
        Me.gbSession.Location = New System.Drawing.Point(16, 8)
        Me.gbSession.Name = "gbSession"
        Me.gbSession.Size = New System.Drawing.Size(272, 264)
        Me.gbSession.TabIndex = 23
        Me.gbSession.TabStop = False
        Me.gbSession.Text = "Sesssion"
        '
        'LbUserCode
        '
        Me.LbUserCode.Location = New System.Drawing.Point(8, 24)
        Me.LbUserCode.Name = "LbUserCode"
        Me.LbUserCode.Size = New System.Drawing.Size(80, 16)
        Me.LbUserCode.TabIndex = 24
        Me.LbUserCode.Text = "Logon as User"
        '
        'LbUserPassword
        '
        Me.LbUserPassword.Location = New System.Drawing.Point(152, 24)
        Me.LbUserPassword.Name = "LbUserPassword"
        Me.LbUserPassword.Size = New System.Drawing.Size(96, 16)
        Me.LbUserPassword.TabIndex = 23
        Me.LbUserPassword.Text = "User Password"
        '
        'TxUserPassword
        '
        Me.TxUserPassword.Location = New System.Drawing.Point(152, 40)
        Me.TxUserPassword.Name = "TxUserPassword"
        Me.TxUserPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxUserPassword.Size = New System.Drawing.Size(96, 20)
        Me.TxUserPassword.TabIndex = 22
        '
        'TxUserCode
        '
        Me.TxUserCode.Location = New System.Drawing.Point(8, 40)
        Me.TxUserCode.Name = "TxUserCode"
        Me.TxUserCode.Size = New System.Drawing.Size(88, 20)
        Me.TxUserCode.TabIndex = 21
        Me.TxUserCode.Text = "guest"
        '
        'cbWebServiceURL
        '
        Me.cbWebServiceURL.Location = New System.Drawing.Point(8, 96)
        Me.cbWebServiceURL.Name = "cbWebServiceURL"
        Me.cbWebServiceURL.Size = New System.Drawing.Size(256, 21)
        Me.cbWebServiceURL.TabIndex = 20
        '
        'lbWebServiceURL
        '
        Me.lbWebServiceURL.Location = New System.Drawing.Point(8, 72)
        Me.lbWebServiceURL.Name = "lbWebServiceURL"
        Me.lbWebServiceURL.Size = New System.Drawing.Size(104, 16)
        Me.lbWebServiceURL.TabIndex = 18
        Me.lbWebServiceURL.Text = "Web Service Url"
        '
        'cmSessionStart
        '
        Me.cmSessionStart.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmSessionStart.ImageIndex = 3
        Me.cmSessionStart.ImageList = Me.ImageList1
        Me.cmSessionStart.Location = New System.Drawing.Point(8, 128)
        Me.cmSessionStart.Name = "cmSessionStart"
        Me.cmSessionStart.Size = New System.Drawing.Size(248, 32)
        Me.cmSessionStart.TabIndex = 12
        Me.cmSessionStart.Text = "Start Session"
        '
        'txSessionID
        '
        Me.txSessionID.Location = New System.Drawing.Point(8, 184)
        Me.txSessionID.Name = "txSessionID"
        Me.txSessionID.Size = New System.Drawing.Size(208, 20)
        Me.txSessionID.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 168)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Session ID"
        '
        'cmSessionEnd
        '
        Me.cmSessionEnd.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmSessionEnd.ImageIndex = 1
        Me.cmSessionEnd.Location = New System.Drawing.Point(8, 216)
        Me.cmSessionEnd.Name = "cmSessionEnd"
        Me.cmSessionEnd.Size = New System.Drawing.Size(248, 32)
        Me.cmSessionEnd.TabIndex = 15
        Me.cmSessionEnd.Text = "End Session"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ckQueryEnabled1)
        Me.TabPage2.Controls.Add(Me.TxQuery1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(480, 286)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Query 1"
        '
        'ckQueryEnabled1
        '
        Me.ckQueryEnabled1.Checked = True
        Me.ckQueryEnabled1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckQueryEnabled1.Location = New System.Drawing.Point(16, 8)
        Me.ckQueryEnabled1.Name = "ckQueryEnabled1"
        Me.ckQueryEnabled1.Size = New System.Drawing.Size(416, 16)
        Me.ckQueryEnabled1.TabIndex = 1
        Me.ckQueryEnabled1.Text = "Enabled"
        '
        'TxQuery1
        '
        Me.TxQuery1.Location = New System.Drawing.Point(8, 40)
        Me.TxQuery1.Multiline = True
        Me.TxQuery1.Name = "TxQuery1"
        Me.TxQuery1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxQuery1.Size = New System.Drawing.Size(456, 232)
        Me.TxQuery1.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.ckQueryEnabled2)
        Me.TabPage3.Controls.Add(Me.TxQuery2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(480, 286)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Query 2"
        '
        'ckQueryEnabled2
        '
        Me.ckQueryEnabled2.Checked = True
        Me.ckQueryEnabled2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckQueryEnabled2.Location = New System.Drawing.Point(16, 8)
        Me.ckQueryEnabled2.Name = "ckQueryEnabled2"
        Me.ckQueryEnabled2.Size = New System.Drawing.Size(440, 16)
        Me.ckQueryEnabled2.TabIndex = 2
        Me.ckQueryEnabled2.Text = "Enabled"
        '
        'TxQuery2
        '
        Me.TxQuery2.Location = New System.Drawing.Point(12, 40)
        Me.TxQuery2.Multiline = True
        Me.TxQuery2.Name = "TxQuery2"
        Me.TxQuery2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxQuery2.Size = New System.Drawing.Size(456, 232)
        Me.TxQuery2.TabIndex = 1
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ckQueryEnabled3)
        Me.TabPage4.Controls.Add(Me.TxQuery3)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(480, 286)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Query 3"
        '
        'ckQueryEnabled3
        '
        Me.ckQueryEnabled3.Checked = True
        Me.ckQueryEnabled3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckQueryEnabled3.Location = New System.Drawing.Point(16, 8)
        Me.ckQueryEnabled3.Name = "ckQueryEnabled3"
        Me.ckQueryEnabled3.Size = New System.Drawing.Size(448, 25)
        Me.ckQueryEnabled3.TabIndex = 3
        Me.ckQueryEnabled3.Text = "Enabled"
        '
        'TxQuery3
        '
        Me.TxQuery3.Location = New System.Drawing.Point(12, 40)
        Me.TxQuery3.Multiline = True
        Me.TxQuery3.Name = "TxQuery3"
        Me.TxQuery3.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxQuery3.Size = New System.Drawing.Size(456, 232)
        Me.TxQuery3.TabIndex = 2
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ckQueryEnabled4)
        Me.TabPage5.Controls.Add(Me.TxQuery4)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(480, 286)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Query 4"
        '
        'ckQueryEnabled4
        '
        Me.ckQueryEnabled4.Checked = True
        Me.ckQueryEnabled4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckQueryEnabled4.Location = New System.Drawing.Point(16, 8)
        Me.ckQueryEnabled4.Name = "ckQueryEnabled4"
        Me.ckQueryEnabled4.Size = New System.Drawing.Size(440, 16)
        Me.ckQueryEnabled4.TabIndex = 4
        Me.ckQueryEnabled4.Text = "Enabled"
        '
        'TxQuery4
        '
        Me.TxQuery4.Location = New System.Drawing.Point(12, 40)
        Me.TxQuery4.Multiline = True
        Me.TxQuery4.Name = "TxQuery4"
        Me.TxQuery4.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxQuery4.Size = New System.Drawing.Size(456, 232)
        Me.TxQuery4.TabIndex = 3
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.ckQueryEnabled5)
        Me.TabPage6.Controls.Add(Me.TxQuery5)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(480, 286)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Query 5"
        '
        'ckQueryEnabled5
        '
        Me.ckQueryEnabled5.Checked = True
        Me.ckQueryEnabled5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckQueryEnabled5.Location = New System.Drawing.Point(16, 8)
        Me.ckQueryEnabled5.Name = "ckQueryEnabled5"
        Me.ckQueryEnabled5.Size = New System.Drawing.Size(440, 16)
        Me.ckQueryEnabled5.TabIndex = 5
        Me.ckQueryEnabled5.Text = "Enabled"
        '
        'TxQuery5
        '
        Me.TxQuery5.Location = New System.Drawing.Point(12, 40)
        Me.TxQuery5.Multiline = True
        Me.TxQuery5.Name = "TxQuery5"
        Me.TxQuery5.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxQuery5.Size = New System.Drawing.Size(456, 232)
        Me.TxQuery5.TabIndex = 4
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.ckQueryEnabled6)
        Me.TabPage7.Controls.Add(Me.TxQuery6)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(480, 286)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Query 6"
        '
        'ckQueryEnabled6
        '
        Me.ckQueryEnabled6.Checked = True
        Me.ckQueryEnabled6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckQueryEnabled6.Location = New System.Drawing.Point(16, 8)
        Me.ckQueryEnabled6.Name = "ckQueryEnabled6"
        Me.ckQueryEnabled6.Size = New System.Drawing.Size(432, 16)
        Me.ckQueryEnabled6.TabIndex = 5
        Me.ckQueryEnabled6.Text = "Enabled"
        '
        'TxQuery6
        '
        Me.TxQuery6.Location = New System.Drawing.Point(12, 40)
        Me.TxQuery6.Multiline = True
        Me.TxQuery6.Name = "TxQuery6"
        Me.TxQuery6.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxQuery6.Size = New System.Drawing.Size(456, 232)
        Me.TxQuery6.TabIndex = 4
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.ckQueryEnabled7)
        Me.TabPage8.Controls.Add(Me.TxQuery7)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(480, 286)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Query 7"
        '
        'ckQueryEnabled7
        '
        Me.ckQueryEnabled7.Checked = True
        Me.ckQueryEnabled7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckQueryEnabled7.Location = New System.Drawing.Point(16, 8)
        Me.ckQueryEnabled7.Name = "ckQueryEnabled7"
        Me.ckQueryEnabled7.Size = New System.Drawing.Size(456, 16)
        Me.ckQueryEnabled7.TabIndex = 7
        Me.ckQueryEnabled7.Text = "Enabled"
        '
        'TxQuery7
        '
        Me.TxQuery7.Location = New System.Drawing.Point(12, 43)
        Me.TxQuery7.Multiline = True
        Me.TxQuery7.Name = "TxQuery7"
        Me.TxQuery7.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxQuery7.Size = New System.Drawing.Size(456, 232)
        Me.TxQuery7.TabIndex = 6
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.ckQueryEnabled8)
        Me.TabPage9.Controls.Add(Me.TxQuery8)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(480, 286)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "Query 8"
        '
        'ckQueryEnabled8
        '
        Me.ckQueryEnabled8.Checked = True
        Me.ckQueryEnabled8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckQueryEnabled8.Location = New System.Drawing.Point(16, 11)
        Me.ckQueryEnabled8.Name = "ckQueryEnabled8"
        Me.ckQueryEnabled8.Size = New System.Drawing.Size(448, 16)
        Me.ckQueryEnabled8.TabIndex = 7
        Me.ckQueryEnabled8.Text = "Enabled"
        '
        'TxQuery8
        '
        Me.TxQuery8.Location = New System.Drawing.Point(16, 40)
        Me.TxQuery8.Multiline = True
        Me.TxQuery8.Name = "TxQuery8"
        Me.TxQuery8.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxQuery8.Size = New System.Drawing.Size(456, 232)
        Me.TxQuery8.TabIndex = 6
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.cmDeleteCounters)
        Me.TabPage10.Controls.Add(Me.CkMinimizeThreadWindows)
        Me.TabPage10.Controls.Add(Me.cmStartThreads)
        Me.TabPage10.Controls.Add(Me.ckShowProgressBar)
        Me.TabPage10.Controls.Add(Me.Label10)
        Me.TabPage10.Controls.Add(Me.txThreadCount)
        Me.TabPage10.Controls.Add(Me.CkLogonMode)
        Me.TabPage10.Controls.Add(Me.CkSessionMode)
        Me.TabPage10.Controls.Add(Me.txPageDelayIfNotReady)
        Me.TabPage10.Controls.Add(Me.Label9)
        Me.TabPage10.Controls.Add(Me.GpParms)
        Me.TabPage10.Controls.Add(Me.GroupBox1)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(480, 286)
        Me.TabPage10.TabIndex = 9
        Me.TabPage10.Text = "Other"
        '
        'cmDeleteCounters
        '
        Me.cmDeleteCounters.Location = New System.Drawing.Point(187, 204)
        Me.cmDeleteCounters.Name = "cmDeleteCounters"
        Me.cmDeleteCounters.Size = New System.Drawing.Size(97, 27)
        Me.cmDeleteCounters.TabIndex = 44
        Me.cmDeleteCounters.Text = "Delete Counters"
        Me.cmDeleteCounters.UseVisualStyleBackColor = True
        '
        'CkMinimizeThreadWindows
        '
        Me.CkMinimizeThreadWindows.AutoSize = True
        Me.CkMinimizeThreadWindows.Location = New System.Drawing.Point(13, 205)
        Me.CkMinimizeThreadWindows.Name = "CkMinimizeThreadWindows"
        Me.CkMinimizeThreadWindows.Size = New System.Drawing.Size(150, 17)
        Me.CkMinimizeThreadWindows.TabIndex = 43
        Me.CkMinimizeThreadWindows.Text = "Minimize Thread Windows"
        Me.CkMinimizeThreadWindows.UseVisualStyleBackColor = True
        '
        'cmStartThreads
        '
        Me.cmStartThreads.Location = New System.Drawing.Point(13, 248)
        Me.cmStartThreads.Name = "cmStartThreads"
        Me.cmStartThreads.Size = New System.Drawing.Size(140, 26)
        Me.cmStartThreads.TabIndex = 42
        Me.cmStartThreads.Text = "Start Threads"
        Me.cmStartThreads.UseVisualStyleBackColor = True
        '
        'ckShowProgressBar
        '
        Me.ckShowProgressBar.AutoSize = True
        Me.ckShowProgressBar.Checked = True
        Me.ckShowProgressBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckShowProgressBar.Location = New System.Drawing.Point(13, 113)
        Me.ckShowProgressBar.Name = "ckShowProgressBar"
        Me.ckShowProgressBar.Size = New System.Drawing.Size(116, 17)
        Me.ckShowProgressBar.TabIndex = 41
        Me.ckShowProgressBar.Text = "Show Progress Bar"
        Me.ckShowProgressBar.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(171, 254)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 13)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "Thread No."
        '
        'txThreadCount
        '
        Me.txThreadCount.Location = New System.Drawing.Point(245, 252)
        Me.txThreadCount.Name = "txThreadCount"
        Me.txThreadCount.Size = New System.Drawing.Size(39, 20)
        Me.txThreadCount.TabIndex = 39
        Me.txThreadCount.Text = "2"
        Me.txThreadCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CkLogonMode
        '
        Me.CkLogonMode.AutoSize = True
        Me.CkLogonMode.Location = New System.Drawing.Point(13, 182)
        Me.CkLogonMode.Name = "CkLogonMode"
        Me.CkLogonMode.Size = New System.Drawing.Size(155, 17)
        Me.CkLogonMode.TabIndex = 37
        Me.CkLogonMode.Text = "Logon / Logoff each Query"
        Me.CkLogonMode.UseVisualStyleBackColor = True
        '
        'CkSessionMode
        '
        Me.CkSessionMode.AutoSize = True
        Me.CkSessionMode.Location = New System.Drawing.Point(13, 159)
        Me.CkSessionMode.Name = "CkSessionMode"
        Me.CkSessionMode.Size = New System.Drawing.Size(191, 17)
        Me.CkSessionMode.TabIndex = 36
        Me.CkSessionMode.Text = "Create new session for each Query"
        Me.CkSessionMode.UseVisualStyleBackColor = True
        '
        'txPageDelayIfNotReady
        '
        Me.txPageDelayIfNotReady.Location = New System.Drawing.Point(247, 130)
        Me.txPageDelayIfNotReady.Name = "txPageDelayIfNotReady"
        Me.txPageDelayIfNotReady.Size = New System.Drawing.Size(37, 20)
        Me.txPageDelayIfNotReady.TabIndex = 35
        Me.txPageDelayIfNotReady.Text = "100"
        Me.txPageDelayIfNotReady.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 133)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(222, 13)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Page delay in milliseconds if page is not ready"
        '
        'GpParms
        '
        Me.GpParms.Controls.Add(Me.cmSaveQueryFile)
        Me.GpParms.Controls.Add(Me.cmLoadQueryFile)
        Me.GpParms.Controls.Add(Me.cmClear)
        Me.GpParms.Controls.Add(Me.Label8)
        Me.GpParms.Controls.Add(Me.TxParm5)
        Me.GpParms.Controls.Add(Me.Label7)
        Me.GpParms.Controls.Add(Me.TxParm4)
        Me.GpParms.Controls.Add(Me.Label6)
        Me.GpParms.Controls.Add(Me.txParm3)
        Me.GpParms.Controls.Add(Me.Label5)
        Me.GpParms.Controls.Add(Me.LbParm1)
        Me.GpParms.Controls.Add(Me.txParm2)
        Me.GpParms.Controls.Add(Me.TxParm1)
        Me.GpParms.Location = New System.Drawing.Point(290, 9)
        Me.GpParms.Name = "GpParms"
        Me.GpParms.Size = New System.Drawing.Size(187, 265)
        Me.GpParms.TabIndex = 2
        Me.GpParms.TabStop = False
        Me.GpParms.Text = "Queries"
        '
        'cmSaveQueryFile
        '
        Me.cmSaveQueryFile.Location = New System.Drawing.Point(20, 80)
        Me.cmSaveQueryFile.Name = "cmSaveQueryFile"
        Me.cmSaveQueryFile.Size = New System.Drawing.Size(120, 24)
        Me.cmSaveQueryFile.TabIndex = 41
        Me.cmSaveQueryFile.Text = "Save Query File"
        Me.cmSaveQueryFile.UseVisualStyleBackColor = True
        '
        'cmLoadQueryFile
        '
        Me.cmLoadQueryFile.Location = New System.Drawing.Point(20, 51)
        Me.cmLoadQueryFile.Name = "cmLoadQueryFile"
        Me.cmLoadQueryFile.Size = New System.Drawing.Size(120, 23)
        Me.cmLoadQueryFile.TabIndex = 40
        Me.cmLoadQueryFile.Text = "Load Query File"
        Me.cmLoadQueryFile.UseVisualStyleBackColor = True
        '
        'cmClear
        '
        Me.cmClear.Location = New System.Drawing.Point(20, 19)
        Me.cmClear.Name = "cmClear"
        Me.cmClear.Size = New System.Drawing.Size(120, 24)
        Me.cmClear.TabIndex = 39
        Me.cmClear.Text = "Deselect All Queries"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 233)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "@P5"
        '
        'TxParm5
        '
        Me.TxParm5.Location = New System.Drawing.Point(58, 233)
        Me.TxParm5.Name = "TxParm5"
        Me.TxParm5.Size = New System.Drawing.Size(109, 20)
        Me.TxParm5.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 209)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(31, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "@P4"
        '
        'TxParm4
        '
        Me.TxParm4.Location = New System.Drawing.Point(58, 207)
        Me.TxParm4.Name = "TxParm4"
        Me.TxParm4.Size = New System.Drawing.Size(109, 20)
        Me.TxParm4.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 182)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "@P3"
        '
        'txParm3
        '
        Me.txParm3.Location = New System.Drawing.Point(58, 179)
        Me.txParm3.Name = "txParm3"
        Me.txParm3.Size = New System.Drawing.Size(109, 20)
        Me.txParm3.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 156)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "@P2"
        '
        'LbParm1
        '
        Me.LbParm1.AutoSize = True
        Me.LbParm1.Location = New System.Drawing.Point(15, 127)
        Me.LbParm1.Name = "LbParm1"
        Me.LbParm1.Size = New System.Drawing.Size(31, 13)
        Me.LbParm1.TabIndex = 2
        Me.LbParm1.Text = "@P1"
        '
        'txParm2
        '
        Me.txParm2.Location = New System.Drawing.Point(58, 153)
        Me.txParm2.Name = "txParm2"
        Me.txParm2.Size = New System.Drawing.Size(109, 20)
        Me.txParm2.TabIndex = 1
        '
        'TxParm1
        '
        Me.TxParm1.Location = New System.Drawing.Point(58, 124)
        Me.TxParm1.Name = "TxParm1"
        Me.TxParm1.Size = New System.Drawing.Size(109, 20)
        Me.TxParm1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LbPingResults)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TxPingSize)
        Me.GroupBox1.Controls.Add(Me.cmPing)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(208, 98)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ping Test"
        '
        'LbPingResults
        '
        Me.LbPingResults.Location = New System.Drawing.Point(68, 70)
        Me.LbPingResults.Name = "LbPingResults"
        Me.LbPingResults.Size = New System.Drawing.Size(104, 16)
        Me.LbPingResults.TabIndex = 3
        Me.LbPingResults.Text = "xxxxx"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Buffer Size"
        '
        'TxPingSize
        '
        Me.TxPingSize.Location = New System.Drawing.Point(6, 70)
        Me.TxPingSize.Name = "TxPingSize"
        Me.TxPingSize.Size = New System.Drawing.Size(56, 20)
        Me.TxPingSize.TabIndex = 1
        Me.TxPingSize.Text = "5000"
        '
        'cmPing
        '
        Me.cmPing.Enabled = False
        Me.cmPing.Location = New System.Drawing.Point(8, 24)
        Me.cmPing.Name = "cmPing"
        Me.cmPing.Size = New System.Drawing.Size(160, 24)
        Me.cmPing.TabIndex = 0
        Me.cmPing.Text = "Start"
        '
        'pgBar
        '
        Me.pgBar.Location = New System.Drawing.Point(4, 325)
        Me.pgBar.Maximum = 10000
        Me.pgBar.Name = "pgBar"
        Me.pgBar.Size = New System.Drawing.Size(480, 16)
        Me.pgBar.TabIndex = 30
        '
        'cmStopThread
        '
        Me.cmStopThread.Location = New System.Drawing.Point(4, 347)
        Me.cmStopThread.Name = "cmStopThread"
        Me.cmStopThread.Size = New System.Drawing.Size(190, 41)
        Me.cmStopThread.TabIndex = 32
        Me.cmStopThread.Text = "Stop all threads"
        Me.cmStopThread.UseVisualStyleBackColor = True
        '
        'cmRefreshLog
        '
        Me.cmRefreshLog.Location = New System.Drawing.Point(214, 347)
        Me.cmRefreshLog.Name = "cmRefreshLog"
        Me.cmRefreshLog.Size = New System.Drawing.Size(190, 40)
        Me.cmRefreshLog.TabIndex = 34
        Me.cmRefreshLog.Text = "Refresh Log"
        Me.cmRefreshLog.UseVisualStyleBackColor = True
        '
        'lvLog
        '
        Me.lvLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvLog.Location = New System.Drawing.Point(4, 403)
        Me.lvLog.Name = "lvLog"
        Me.lvLog.Size = New System.Drawing.Size(480, 0)
        Me.lvLog.TabIndex = 35
        Me.lvLog.UseCompatibleStateImageBehavior = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(490, 344)
        Me.Controls.Add(Me.cmRefreshLog)
        Me.Controls.Add(Me.cmStopThread)
        Me.Controls.Add(Me.pgBar)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.lvLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Agora.Gateway.LoadTester"
        Me.SSTab1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.pcRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSession.ResumeLayout(False)
        Me.gbSession.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.GpParms.ResumeLayout(False)
        Me.GpParms.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
