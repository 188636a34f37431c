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
    Friend WithEvents lbThreadNo As System.Windows.Forms.Label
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
    Friend WithEvents dlgSaveQueryFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dlgOpenQueryFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmDeleteCounters As System.Windows.Forms.Button
    Friend WithEvents tpQuery1 As System.Windows.Forms.TabPage
    Friend WithEvents tpQuery2 As System.Windows.Forms.TabPage
    Friend WithEvents tpQuery3 As System.Windows.Forms.TabPage
    Friend WithEvents tpQuery4 As System.Windows.Forms.TabPage
    Friend WithEvents gbSession As System.Windows.Forms.GroupBox
    Friend WithEvents cbWebServiceURL As System.Windows.Forms.ComboBox
    Friend WithEvents lbWebServiceURL As System.Windows.Forms.Label
    Friend WithEvents cmSessionStart As System.Windows.Forms.Button
    Friend WithEvents txSessionID As System.Windows.Forms.TextBox
    Friend WithEvents lbSessionID As System.Windows.Forms.Label
    Friend WithEvents cmSessionEnd As System.Windows.Forms.Button
    Friend WithEvents TxQuery1 As System.Windows.Forms.TextBox
    Friend WithEvents TxQuery2 As System.Windows.Forms.TextBox
    Friend WithEvents TxQuery3 As System.Windows.Forms.TextBox
    Friend WithEvents TxQuery4 As System.Windows.Forms.TextBox
    Friend WithEvents cmStart As System.Windows.Forms.Button
    Friend WithEvents cmStop As System.Windows.Forms.Button
    Friend WithEvents TxDelay As System.Windows.Forms.TextBox
    Friend WithEvents lbQueryDelay As System.Windows.Forms.Label
    Friend WithEvents LbStats As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pcRefresh As System.Windows.Forms.PictureBox
    Friend WithEvents LbChange As System.Windows.Forms.Label
    Friend WithEvents lbPageDelay As System.Windows.Forms.Label
    Friend WithEvents txPageDelay As System.Windows.Forms.TextBox
    Friend WithEvents pgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents LbRateRecords As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TxUserCode As System.Windows.Forms.TextBox
    Friend WithEvents TxUserPassword As System.Windows.Forms.TextBox
    Friend WithEvents LbUserPassword As System.Windows.Forms.Label
    Friend WithEvents LbUserCode As System.Windows.Forms.Label
    Friend WithEvents tpQuery5 As System.Windows.Forms.TabPage
    Friend WithEvents tpQuery6 As System.Windows.Forms.TabPage
    Friend WithEvents TxQuery5 As System.Windows.Forms.TextBox
    Friend WithEvents TxQuery6 As System.Windows.Forms.TextBox
    Private WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tabQueries As System.Windows.Forms.TabControl
    Friend WithEvents ckQueryEnabled1 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled2 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled3 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled4 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled5 As System.Windows.Forms.CheckBox
    Friend WithEvents ckQueryEnabled6 As System.Windows.Forms.CheckBox
    Friend WithEvents tpQuery7 As System.Windows.Forms.TabPage
    Friend WithEvents tpQuery8 As System.Windows.Forms.TabPage
    Friend WithEvents ckQueryEnabled7 As System.Windows.Forms.CheckBox
    Friend WithEvents TxQuery7 As System.Windows.Forms.TextBox
    Friend WithEvents ckQueryEnabled8 As System.Windows.Forms.CheckBox
    Friend WithEvents TxQuery8 As System.Windows.Forms.TextBox
    Friend WithEvents tpOther As System.Windows.Forms.TabPage
    Friend WithEvents gbPingTest As System.Windows.Forms.GroupBox
    Friend WithEvents cmPing As System.Windows.Forms.Button
    Friend WithEvents TxPingSize As System.Windows.Forms.TextBox
    Friend WithEvents lbBufferSize As System.Windows.Forms.Label
    Friend WithEvents GpParms As System.Windows.Forms.GroupBox
    Friend WithEvents LbParm3 As System.Windows.Forms.Label
    Friend WithEvents txParm3 As System.Windows.Forms.TextBox
    Friend WithEvents LbParm2 As System.Windows.Forms.Label
    Friend WithEvents LbParm1 As System.Windows.Forms.Label
    Friend WithEvents txParm2 As System.Windows.Forms.TextBox
    Friend WithEvents TxParm1 As System.Windows.Forms.TextBox
    Friend WithEvents LbParm5 As System.Windows.Forms.Label
    Friend WithEvents TxParm5 As System.Windows.Forms.TextBox
    Friend WithEvents LbParm4 As System.Windows.Forms.Label
    Friend WithEvents TxParm4 As System.Windows.Forms.TextBox
    Friend WithEvents txPageDelayIfNotReady As System.Windows.Forms.TextBox
    Friend WithEvents lbPageNotReadyDelay As System.Windows.Forms.Label
    Friend WithEvents LbPingResults As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tabQueries = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.LbRate = New System.Windows.Forms.Label()
        Me.pcRefresh = New System.Windows.Forms.PictureBox()
        Me.LbRateRecords = New System.Windows.Forms.Label()
        Me.txPageDelay = New System.Windows.Forms.TextBox()
        Me.lbPageDelay = New System.Windows.Forms.Label()
        Me.LbChange = New System.Windows.Forms.Label()
        Me.LbStats = New System.Windows.Forms.Label()
        Me.lbQueryDelay = New System.Windows.Forms.Label()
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
        Me.lbSessionID = New System.Windows.Forms.Label()
        Me.cmSessionEnd = New System.Windows.Forms.Button()
        Me.tpQuery1 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled1 = New System.Windows.Forms.CheckBox()
        Me.TxQuery1 = New System.Windows.Forms.TextBox()
        Me.tpQuery2 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled2 = New System.Windows.Forms.CheckBox()
        Me.TxQuery2 = New System.Windows.Forms.TextBox()
        Me.tpQuery3 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled3 = New System.Windows.Forms.CheckBox()
        Me.TxQuery3 = New System.Windows.Forms.TextBox()
        Me.tpQuery4 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled4 = New System.Windows.Forms.CheckBox()
        Me.TxQuery4 = New System.Windows.Forms.TextBox()
        Me.tpQuery5 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled5 = New System.Windows.Forms.CheckBox()
        Me.TxQuery5 = New System.Windows.Forms.TextBox()
        Me.tpQuery6 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled6 = New System.Windows.Forms.CheckBox()
        Me.TxQuery6 = New System.Windows.Forms.TextBox()
        Me.tpQuery7 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled7 = New System.Windows.Forms.CheckBox()
        Me.TxQuery7 = New System.Windows.Forms.TextBox()
        Me.tpQuery8 = New System.Windows.Forms.TabPage()
        Me.ckQueryEnabled8 = New System.Windows.Forms.CheckBox()
        Me.TxQuery8 = New System.Windows.Forms.TextBox()
        Me.tpOther = New System.Windows.Forms.TabPage()
        Me.cmDeleteCounters = New System.Windows.Forms.Button()
        Me.CkMinimizeThreadWindows = New System.Windows.Forms.CheckBox()
        Me.cmStartThreads = New System.Windows.Forms.Button()
        Me.ckShowProgressBar = New System.Windows.Forms.CheckBox()
        Me.lbThreadNo = New System.Windows.Forms.Label()
        Me.txThreadCount = New System.Windows.Forms.TextBox()
        Me.CkLogonMode = New System.Windows.Forms.CheckBox()
        Me.CkSessionMode = New System.Windows.Forms.CheckBox()
        Me.txPageDelayIfNotReady = New System.Windows.Forms.TextBox()
        Me.lbPageNotReadyDelay = New System.Windows.Forms.Label()
        Me.GpParms = New System.Windows.Forms.GroupBox()
        Me.cmSaveQueryFile = New System.Windows.Forms.Button()
        Me.cmLoadQueryFile = New System.Windows.Forms.Button()
        Me.cmClear = New System.Windows.Forms.Button()
        Me.LbParm5 = New System.Windows.Forms.Label()
        Me.TxParm5 = New System.Windows.Forms.TextBox()
        Me.LbParm4 = New System.Windows.Forms.Label()
        Me.TxParm4 = New System.Windows.Forms.TextBox()
        Me.LbParm3 = New System.Windows.Forms.Label()
        Me.txParm3 = New System.Windows.Forms.TextBox()
        Me.LbParm2 = New System.Windows.Forms.Label()
        Me.LbParm1 = New System.Windows.Forms.Label()
        Me.txParm2 = New System.Windows.Forms.TextBox()
        Me.TxParm1 = New System.Windows.Forms.TextBox()
        Me.gbPingTest = New System.Windows.Forms.GroupBox()
        Me.LbPingResults = New System.Windows.Forms.Label()
        Me.lbBufferSize = New System.Windows.Forms.Label()
        Me.TxPingSize = New System.Windows.Forms.TextBox()
        Me.cmPing = New System.Windows.Forms.Button()
        Me.pgBar = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmStopThread = New System.Windows.Forms.Button()
        Me.cmRefreshLog = New System.Windows.Forms.Button()
        Me.lvLog = New System.Windows.Forms.ListView()
        Me.dlgSaveQueryFile = New System.Windows.Forms.SaveFileDialog()
        Me.dlgOpenQueryFile = New System.Windows.Forms.OpenFileDialog()
        Me.tabQueries.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.pcRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSession.SuspendLayout()
        Me.tpQuery1.SuspendLayout()
        Me.tpQuery2.SuspendLayout()
        Me.tpQuery3.SuspendLayout()
        Me.tpQuery4.SuspendLayout()
        Me.tpQuery5.SuspendLayout()
        Me.tpQuery6.SuspendLayout()
        Me.tpQuery7.SuspendLayout()
        Me.tpQuery8.SuspendLayout()
        Me.tpOther.SuspendLayout()
        Me.GpParms.SuspendLayout()
        Me.gbPingTest.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabQueries
        '
        Me.tabQueries.Controls.Add(Me.TabPage1)
        Me.tabQueries.Controls.Add(Me.tpQuery1)
        Me.tabQueries.Controls.Add(Me.tpQuery2)
        Me.tabQueries.Controls.Add(Me.tpQuery3)
        Me.tabQueries.Controls.Add(Me.tpQuery4)
        Me.tabQueries.Controls.Add(Me.tpQuery5)
        Me.tabQueries.Controls.Add(Me.tpQuery6)
        Me.tabQueries.Controls.Add(Me.tpQuery7)
        Me.tabQueries.Controls.Add(Me.tpQuery8)
        Me.tabQueries.Controls.Add(Me.tpOther)
        Me.tabQueries.Location = New System.Drawing.Point(4, 11)
        Me.tabQueries.Name = "tabQueries"
        Me.tabQueries.SelectedIndex = 0
        Me.tabQueries.Size = New System.Drawing.Size(488, 312)
        Me.tabQueries.TabIndex = 23
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.LbRate)
        Me.TabPage1.Controls.Add(Me.pcRefresh)
        Me.TabPage1.Controls.Add(Me.LbRateRecords)
        Me.TabPage1.Controls.Add(Me.txPageDelay)
        Me.TabPage1.Controls.Add(Me.lbPageDelay)
        Me.TabPage1.Controls.Add(Me.LbChange)
        Me.TabPage1.Controls.Add(Me.LbStats)
        Me.TabPage1.Controls.Add(Me.lbQueryDelay)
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
        'lbPageDelay
        '
        Me.lbPageDelay.Location = New System.Drawing.Point(304, 152)
        Me.lbPageDelay.Name = "lbPageDelay"
        Me.lbPageDelay.Size = New System.Drawing.Size(160, 16)
        Me.lbPageDelay.TabIndex = 33
        Me.lbPageDelay.Text = "Page delay in milliseconds"
        '
        'LbChange
        '
        Me.LbChange.ForeColor = System.Drawing.Color.Blue
        Me.LbChange.Location = New System.Drawing.Point(304, 184)
        Me.LbChange.Name = "LbChange"
        Me.LbChange.Size = New System.Drawing.Size(48, 16)
        Me.LbChange.TabIndex = 32
        Me.LbChange.Text = "lbPageDelay"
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
        'lbQueryDelay
        '
        Me.lbQueryDelay.Location = New System.Drawing.Point(304, 112)
        Me.lbQueryDelay.Name = "lbQueryDelay"
        Me.lbQueryDelay.Size = New System.Drawing.Size(160, 16)
        Me.lbQueryDelay.TabIndex = 27
        Me.lbQueryDelay.Text = "Query delay in milliseconds"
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
        Me.gbSession.Controls.Add(Me.lbSessionID)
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
        'lbSessionID
        '
        Me.lbSessionID.AutoSize = True
        Me.lbSessionID.Location = New System.Drawing.Point(8, 168)
        Me.lbSessionID.Name = "lbSessionID"
        Me.lbSessionID.Size = New System.Drawing.Size(58, 13)
        Me.lbSessionID.TabIndex = 16
        Me.lbSessionID.Text = "Session ID"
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
        'tpQuery1
        '
        Me.tpQuery1.Controls.Add(Me.ckQueryEnabled1)
        Me.tpQuery1.Controls.Add(Me.TxQuery1)
        Me.tpQuery1.Location = New System.Drawing.Point(4, 22)
        Me.tpQuery1.Name = "tpQuery1"
        Me.tpQuery1.Size = New System.Drawing.Size(480, 286)
        Me.tpQuery1.TabIndex = 1
        Me.tpQuery1.Text = "Query 1"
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
        'tpQuery2
        '
        Me.tpQuery2.Controls.Add(Me.ckQueryEnabled2)
        Me.tpQuery2.Controls.Add(Me.TxQuery2)
        Me.tpQuery2.Location = New System.Drawing.Point(4, 22)
        Me.tpQuery2.Name = "tpQuery2"
        Me.tpQuery2.Size = New System.Drawing.Size(480, 286)
        Me.tpQuery2.TabIndex = 2
        Me.tpQuery2.Text = "Query 2"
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
        'tpQuery3
        '
        Me.tpQuery3.Controls.Add(Me.ckQueryEnabled3)
        Me.tpQuery3.Controls.Add(Me.TxQuery3)
        Me.tpQuery3.Location = New System.Drawing.Point(4, 22)
        Me.tpQuery3.Name = "tpQuery3"
        Me.tpQuery3.Size = New System.Drawing.Size(480, 286)
        Me.tpQuery3.TabIndex = 3
        Me.tpQuery3.Text = "Query 3"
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
        'tpQuery4
        '
        Me.tpQuery4.Controls.Add(Me.ckQueryEnabled4)
        Me.tpQuery4.Controls.Add(Me.TxQuery4)
        Me.tpQuery4.Location = New System.Drawing.Point(4, 22)
        Me.tpQuery4.Name = "tpQuery4"
        Me.tpQuery4.Size = New System.Drawing.Size(480, 286)
        Me.tpQuery4.TabIndex = 4
        Me.tpQuery4.Text = "Query 4"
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
        'tpQuery5
        '
        Me.tpQuery5.Controls.Add(Me.ckQueryEnabled5)
        Me.tpQuery5.Controls.Add(Me.TxQuery5)
        Me.tpQuery5.Location = New System.Drawing.Point(4, 22)
        Me.tpQuery5.Name = "tpQuery5"
        Me.tpQuery5.Size = New System.Drawing.Size(480, 286)
        Me.tpQuery5.TabIndex = 5
        Me.tpQuery5.Text = "Query 5"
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
        'tpQuery6
        '
        Me.tpQuery6.Controls.Add(Me.ckQueryEnabled6)
        Me.tpQuery6.Controls.Add(Me.TxQuery6)
        Me.tpQuery6.Location = New System.Drawing.Point(4, 22)
        Me.tpQuery6.Name = "tpQuery6"
        Me.tpQuery6.Size = New System.Drawing.Size(480, 286)
        Me.tpQuery6.TabIndex = 6
        Me.tpQuery6.Text = "Query 6"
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
        'tpQuery7
        '
        Me.tpQuery7.Controls.Add(Me.ckQueryEnabled7)
        Me.tpQuery7.Controls.Add(Me.TxQuery7)
        Me.tpQuery7.Location = New System.Drawing.Point(4, 22)
        Me.tpQuery7.Name = "tpQuery7"
        Me.tpQuery7.Size = New System.Drawing.Size(480, 286)
        Me.tpQuery7.TabIndex = 7
        Me.tpQuery7.Text = "Query 7"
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
        'tpQuery8
        '
        Me.tpQuery8.Controls.Add(Me.ckQueryEnabled8)
        Me.tpQuery8.Controls.Add(Me.TxQuery8)
        Me.tpQuery8.Location = New System.Drawing.Point(4, 22)
        Me.tpQuery8.Name = "tpQuery8"
        Me.tpQuery8.Size = New System.Drawing.Size(480, 286)
        Me.tpQuery8.TabIndex = 8
        Me.tpQuery8.Text = "Query 8"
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
        'tpOther
        '
        Me.tpOther.Controls.Add(Me.cmDeleteCounters)
        Me.tpOther.Controls.Add(Me.CkMinimizeThreadWindows)
        Me.tpOther.Controls.Add(Me.cmStartThreads)
        Me.tpOther.Controls.Add(Me.ckShowProgressBar)
        Me.tpOther.Controls.Add(Me.lbThreadNo)
        Me.tpOther.Controls.Add(Me.txThreadCount)
        Me.tpOther.Controls.Add(Me.CkLogonMode)
        Me.tpOther.Controls.Add(Me.CkSessionMode)
        Me.tpOther.Controls.Add(Me.txPageDelayIfNotReady)
        Me.tpOther.Controls.Add(Me.lbPageNotReadyDelay)
        Me.tpOther.Controls.Add(Me.GpParms)
        Me.tpOther.Controls.Add(Me.gbPingTest)
        Me.tpOther.Location = New System.Drawing.Point(4, 22)
        Me.tpOther.Name = "tpOther"
        Me.tpOther.Size = New System.Drawing.Size(480, 286)
        Me.tpOther.TabIndex = 9
        Me.tpOther.Text = "Other"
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
        'lbThreadNo
        '
        Me.lbThreadNo.AutoSize = True
        Me.lbThreadNo.Location = New System.Drawing.Point(171, 254)
        Me.lbThreadNo.Name = "lbThreadNo"
        Me.lbThreadNo.Size = New System.Drawing.Size(61, 13)
        Me.lbThreadNo.TabIndex = 40
        Me.lbThreadNo.Text = "Thread No."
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
        'lbPageNotReadyDelay
        '
        Me.lbPageNotReadyDelay.AutoSize = True
        Me.lbPageNotReadyDelay.Location = New System.Drawing.Point(10, 133)
        Me.lbPageNotReadyDelay.Name = "lbPageNotReadyDelay"
        Me.lbPageNotReadyDelay.Size = New System.Drawing.Size(222, 13)
        Me.lbPageNotReadyDelay.TabIndex = 34
        Me.lbPageNotReadyDelay.Text = "Page delay in milliseconds if page is not ready"
        '
        'GpParms
        '
        Me.GpParms.Controls.Add(Me.cmSaveQueryFile)
        Me.GpParms.Controls.Add(Me.cmLoadQueryFile)
        Me.GpParms.Controls.Add(Me.cmClear)
        Me.GpParms.Controls.Add(Me.LbParm5)
        Me.GpParms.Controls.Add(Me.TxParm5)
        Me.GpParms.Controls.Add(Me.LbParm4)
        Me.GpParms.Controls.Add(Me.TxParm4)
        Me.GpParms.Controls.Add(Me.LbParm3)
        Me.GpParms.Controls.Add(Me.txParm3)
        Me.GpParms.Controls.Add(Me.LbParm2)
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
        'LbParm5
        '
        Me.LbParm5.AutoSize = True
        Me.LbParm5.Location = New System.Drawing.Point(15, 233)
        Me.LbParm5.Name = "LbParm5"
        Me.LbParm5.Size = New System.Drawing.Size(31, 13)
        Me.LbParm5.TabIndex = 9
        Me.LbParm5.Text = "@P5"
        '
        'TxParm5
        '
        Me.TxParm5.Location = New System.Drawing.Point(58, 233)
        Me.TxParm5.Name = "TxParm5"
        Me.TxParm5.Size = New System.Drawing.Size(109, 20)
        Me.TxParm5.TabIndex = 8
        '
        'LbParm4
        '
        Me.LbParm4.AutoSize = True
        Me.LbParm4.Location = New System.Drawing.Point(15, 209)
        Me.LbParm4.Name = "LbParm4"
        Me.LbParm4.Size = New System.Drawing.Size(31, 13)
        Me.LbParm4.TabIndex = 7
        Me.LbParm4.Text = "@P4"
        '
        'TxParm4
        '
        Me.TxParm4.Location = New System.Drawing.Point(58, 207)
        Me.TxParm4.Name = "TxParm4"
        Me.TxParm4.Size = New System.Drawing.Size(109, 20)
        Me.TxParm4.TabIndex = 6
        '
        'LbParm3
        '
        Me.LbParm3.AutoSize = True
        Me.LbParm3.Location = New System.Drawing.Point(15, 182)
        Me.LbParm3.Name = "LbParm3"
        Me.LbParm3.Size = New System.Drawing.Size(31, 13)
        Me.LbParm3.TabIndex = 5
        Me.LbParm3.Text = "@P3"
        '
        'txParm3
        '
        Me.txParm3.Location = New System.Drawing.Point(58, 179)
        Me.txParm3.Name = "txParm3"
        Me.txParm3.Size = New System.Drawing.Size(109, 20)
        Me.txParm3.TabIndex = 4
        '
        'LbParm2
        '
        Me.LbParm2.AutoSize = True
        Me.LbParm2.Location = New System.Drawing.Point(15, 156)
        Me.LbParm2.Name = "LbParm2"
        Me.LbParm2.Size = New System.Drawing.Size(31, 13)
        Me.LbParm2.TabIndex = 3
        Me.LbParm2.Text = "@P2"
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
        'gbPingTest
        '
        Me.gbPingTest.Controls.Add(Me.LbPingResults)
        Me.gbPingTest.Controls.Add(Me.lbBufferSize)
        Me.gbPingTest.Controls.Add(Me.TxPingSize)
        Me.gbPingTest.Controls.Add(Me.cmPing)
        Me.gbPingTest.Location = New System.Drawing.Point(13, 9)
        Me.gbPingTest.Name = "gbPingTest"
        Me.gbPingTest.Size = New System.Drawing.Size(208, 98)
        Me.gbPingTest.TabIndex = 0
        Me.gbPingTest.TabStop = False
        Me.gbPingTest.Text = "Ping Test"
        '
        'LbPingResults
        '
        Me.LbPingResults.Location = New System.Drawing.Point(68, 70)
        Me.LbPingResults.Name = "LbPingResults"
        Me.LbPingResults.Size = New System.Drawing.Size(104, 16)
        Me.LbPingResults.TabIndex = 3
        Me.LbPingResults.Text = "xxxxx"
        '
        'lbBufferSize
        '
        Me.lbBufferSize.Location = New System.Drawing.Point(6, 51)
        Me.lbBufferSize.Name = "lbBufferSize"
        Me.lbBufferSize.Size = New System.Drawing.Size(64, 16)
        Me.lbBufferSize.TabIndex = 2
        Me.lbBufferSize.Text = "Buffer Size"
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
        'dlgOpenQueryFile
        '
        Me.dlgOpenQueryFile.FileName = "dlgOpenQueryFile"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(490, 344)
        Me.Controls.Add(Me.cmRefreshLog)
        Me.Controls.Add(Me.cmStopThread)
        Me.Controls.Add(Me.pgBar)
        Me.Controls.Add(Me.tabQueries)
        Me.Controls.Add(Me.lvLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Agora.Gateway.LoadTester"
        Me.tabQueries.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.pcRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSession.ResumeLayout(False)
        Me.gbSession.PerformLayout()
        Me.tpQuery1.ResumeLayout(False)
        Me.tpQuery1.PerformLayout()
        Me.tpQuery2.ResumeLayout(False)
        Me.tpQuery2.PerformLayout()
        Me.tpQuery3.ResumeLayout(False)
        Me.tpQuery3.PerformLayout()
        Me.tpQuery4.ResumeLayout(False)
        Me.tpQuery4.PerformLayout()
        Me.tpQuery5.ResumeLayout(False)
        Me.tpQuery5.PerformLayout()
        Me.tpQuery6.ResumeLayout(False)
        Me.tpQuery6.PerformLayout()
        Me.tpQuery7.ResumeLayout(False)
        Me.tpQuery7.PerformLayout()
        Me.tpQuery8.ResumeLayout(False)
        Me.tpQuery8.PerformLayout()
        Me.tpOther.ResumeLayout(False)
        Me.tpOther.PerformLayout()
        Me.GpParms.ResumeLayout(False)
        Me.GpParms.PerformLayout()
        Me.gbPingTest.ResumeLayout(False)
        Me.gbPingTest.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
