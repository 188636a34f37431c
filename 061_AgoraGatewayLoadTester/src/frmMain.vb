' A Windows Forms load tester that runs up to eight configurable queries over and over through the
' oAgora engine object and measures queries and rows per second. A supervisor instance opens a
' session and logs on (cmSessionStart_Click, SessionStart, UserLogon). cmStart_Click then loops
' over the enabled queries, calling DisplayResults to count rows and fetch any further pages,
' until cmStop.Tag becomes non-empty. StartMultipleThreads makes copies of the form as worker
' testers in thread mode, copies this panel's settings into them and runs each one's cmStart_Click
' on a background thread; workers write performance counters and collect LogStats samples that
' cmRefreshLog_Click gathers. Settings are saved to and loaded from XML through csAgoraLoadTester.
Imports System.Threading
Imports Agora.Engine


Public Class frmMain
    Inherits System.Windows.Forms.Form

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Sleep blocks the calling thread for the given milliseconds; every delay in this form runs
    ''' on the thread driving the form. (kernel32 is not to be had here: the framework's own sleep.)
    ''' </summary>
    Public Shared Sub Sleep(ByVal dwMilliseconds As Integer)
        Thread.Sleep(dwMilliseconds)
    End Sub

    ''' <summary>
    ''' Handle of the paged result now being fetched, or empty when none is open. DisplayResults
    ''' sets and clears it, and SessionClose and the closing handler close it on the server if it is
    ''' still set.
    ''' </summary>
    Private _PageHandle As String = ""
    ''' <summary>
    ''' Milliseconds to wait before asking again when a page is not yet ready. It is read from
    ''' txPageDelayIfNotReady at each start, so a blank box gives 0 and the paging loop polls
    ''' without pausing.
    ''' </summary>
    Private _PageDelayIfNotReady As Integer = 0
    ''' <summary>
    ''' Copy of the session id shown in txSessionID and stamped into each LogStats sample. It is
    ''' cleared whenever a session start fails or the session is closed.
    ''' </summary>
    Private _SessionID As String = ""

    ''' <summary>
    ''' Each form instance, including every worker tester, owns its own engine object, so each
    ''' tester runs its own session and logon.
    ''' </summary>
    Private oAgora As New csAgora
    Private _StartTime As DateTime
    ''' <summary>
    ''' _RecordsCount collects rows since the last 10-second rate display and is reset there.
    ''' _RecordsCountThread collects rows since the last performance counter write and is reset
    ''' after each write, so the two count over different spans.
    ''' </summary>
    Private _RecordsCount As Integer
    Private _StartTimeThread As DateTime
    Private _RecordsCountThread As Integer
    Private _ShowProgressBar As Boolean = True
    ''' <summary>
    ''' Number of worker testers this supervisor started. It is 0 until StartMultipleThreads runs
    ''' and is the upper bound of the loops over _Tester in stop and log refresh.
    ''' </summary>
    Private _ThreadCount As Integer = 0
    ''' <summary>
    ''' _Tester and _Thread are sized _ThreadCount + 1 and filled from index 1, so index 0 stays
    ''' Nothing. Tester n runs on _Thread(n).
    ''' </summary>
    Private _Tester() As frmMain
    Private _Thread() As Thread
    ''' <summary>
    ''' Worker number from 1 to _ThreadCount. It is used as the per-worker counter instance name and
    ''' stamped into each LogStats sample.
    ''' </summary>
    Private _ThreadID As Integer
    Private _WindowTitle As String = "Agora.Gateway Load Tester"
    ''' <summary>
    ''' True only on worker testers created by StartMultipleThreads. It turns on counter writing and
    ''' stats logging in cmStart_Click and silences the stop beep.
    ''' </summary>
    Private _ThreadMode As Boolean = False

    ''' <summary>
    ''' One sample that a worker records each time its 10-second rate window closes; the supervisor
    ''' reads these from each tester in cmRefreshLog_Click.
    ''' </summary>
    Public Class LogStats
        ' ** Live Values
        Public QueriesPerSecond As Double
        Public RecordsPerSecond As Double
        Public ThreadID As Integer
        Public TimeStamp As DateTime
        Public SessionID As String = ""
        ''' <summary>
        ''' Enabled query numbers as a bracketed, slash-separated list; with queries 1, 3 and 8
        ''' enabled it reads [1/3/8].
        ''' </summary>
        Public Queries As String = ""
    End Class

    ''' <summary>
    ''' 1-based array that grows in steps of 20. _StatsCount is the number of samples filled and
    ''' _StatsMax the highest index allocated. cmRefreshLog_Click resets _StatsCount to 0 after
    ''' copying, so the slots are written again from index 1.
    ''' </summary>
    Private _Stats() As LogStats
    Private _StatsCount As Integer
    Private _StatsMax As Integer
    ''' <summary>
    ''' Toggled on every counter write in thread mode.
    ''' </summary>
    Private _HeartBeat As Boolean
    ''' <summary>
    ''' Text collected across every log refresh, starting with a header row. It only grows and is
    ''' copied whole to the clipboard each time.
    ''' </summary>
    Private _LogBuffer As String = ""


    ' ** Storage for a specific query that will be executed repetitively
    ' ** to generate noise to the Worker Threads.
    Private _Querys(10) As String
    ''' <summary>
    ''' Both arrays have indexes 0 to 10, but only 1 to 8 are used; the index is the query number,
    ''' matching TxQuery1 to TxQuery8. They are refilled from the panel at each start, so edits made
    ''' during a run take effect only at the next start.
    ''' </summary>
    Private _QuerysEnabled(10) As Boolean


    ''' <summary>
    ''' Path of the last saved or loaded settings file. When nothing has been chosen yet, both
    ''' dialogs offer LoadTest000.xml.
    ''' </summary>
    Private _FileName As String = ""

    ' ** Set of Performance Counters that will be generated and update in-line
    ' ** with the running of the program
    Private _PERFORMANCE_CAT As String = "Agora.Load.Tester"
    ''' <summary>
    ''' Set only on worker testers when a run starts. Each is left Nothing when the counters cannot
    ''' be opened or written, and that turns off all later writes in that run.
    ''' </summary>
    Public CounterQueryPerSec As PerformanceCounter
    Public CounterRecordsPerSec As PerformanceCounter

    ''' <summary>
    ''' Runs the default instance of the form as the supervisor. Every worker tester is a separate
    ''' New frmMain created by StartMultipleThreads.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(My.Forms.frmMain)
    End Sub

    ''' <summary>
    ''' Starts a session and then logs on the panel's user, in that order, because logon goes
    ''' through the session. If logon fails, the session just opened is ended again through
    ''' cmSessionEnd_Click, so no half-open session stays behind. cmStart_Click also calls this
    ''' handler with Nothing arguments when Start Session is still enabled.
    ''' </summary>
    Private Sub cmSessionStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSessionStart.Click
        Dim FeedBackMessage As String = ""
        Dim ConfirmMessage As String = ""
        Dim WindowsUser As String

        Try
            cmSessionStart.Enabled = False
            cmPing.Enabled = False

            ' ** Combine Application Name, WorkStation and Logon credentials to create a 
            ' ** logon workstation name
            WindowsUser = (Application.ProductName & "/" & _
                             SystemInformation.ComputerName & "@" & _
                             SystemInformation.UserDomainName & ":" & _
                             SystemInformation.UserName)

            ' ** Start Pooling connections for the workstation (WindowsUser)
            If Not SessionStart() Then
                ' Only Start Session is enabled again; Ping stays disabled because no session is
                ' open.
                cmSessionStart.Enabled = True
                Exit Sub
            End If

            ' ** Logon on the user pre-defined in User Code, autmatically
            If Not UserLogon() Then
                ' Closes the session that was just opened and puts the buttons back to the
                ' no-session state.
                cmSessionEnd_Click(Nothing, Nothing)
                Exit Sub
            End If

            cmSessionStart.Enabled = False
            cmSessionEnd.Enabled = True
            cmPing.Enabled = True

        Catch ex As Exception
            ' Any exception leaves Start Session enabled so the user can try again; ShowError gets
            ' the class and method name to say where it happened.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            cmSessionStart.Enabled = True
            cmPing.Enabled = False

        End Try

    End Sub

    ''' <summary>
    ''' Thread entry point used by StartMultipleThreads. It runs the same query loop as the Start
    ''' button, on the worker thread, until that tester's stop flag is set.
    ''' </summary>
    Public Sub ExecuteThread()

        cmStart_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Logs off the user in TxUserCode when the engine records a logon. Returns True only when a
    ''' logoff was made; when no user is logged on it returns False, and that ends the per-pass loop
    ''' in cmStart_Click. Feedback text is shown as an error when the logoff fails or as information
    ''' otherwise.
    ''' </summary>
    Private Function UserLogoff() As Boolean
        Dim FeedBackMessage As String = ""
        Dim WindowsUser As String
        Dim UserName As String

        WindowsUser = ""
        UserName = Trim(TxUserCode.Text)

        ' ** logoff user defined in panel
        If oAgora.Users.LogonDone Then
            If Not oAgora.Users.Logoff(UserName, FeedBackMessage, WindowsUser) Then
                MessageBox.Show(FeedBackMessage, "Error User logoff", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Return False
            End If
            If FeedBackMessage <> "" Then
                MessageBox.Show(FeedBackMessage, "User logoff Message", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            End If
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Logs on with the panel's user code and password unless the engine already reports a logon,
    ''' then starts the system if it has not yet started. Returns True when a user is logged on and
    ''' the system is started, or False after showing the error text. When a logon is already
    ''' recorded it returns True at once, so the query loop can call it on every pass.
    ''' </summary>
    Private Function UserLogon() As Boolean
        Dim FeedBackMessage As String = ""
        Dim ConfirmMessage As String = ""
        Dim UserName As String
        Dim Password As String

        If Not oAgora.Users.LogonDone Then
            ' ** Logon the User defined in panel
            UserName = Trim(TxUserCode.Text)
            Password = Trim(TxUserPassword.Text)
            ' Only OK counts as success; every other result is treated as a
            ' failure.
            Select Case oAgora.Users.Logon(UserName, Password, csDtoUser.LS_USER_VALIDATE_MODE.Normal, 0, FeedBackMessage, ConfirmMessage)
                Case csDtoUser.LS_USER_VALIDATE.OK
                Case Else
                    MessageBox.Show(FeedBackMessage, "Error User Logon", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    Return False
            End Select
            If FeedBackMessage <> "" Then
                MessageBox.Show(FeedBackMessage, "User Logon Message", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            End If

            ' ** If not done, Start the system with default parameters
            If Not oAgora.Fenteno.System.StartDone Then
                If Not oAgora.Fenteno.System.Start(FeedBackMessage) Then
                    MessageBox.Show(FeedBackMessage, "Error User Logon", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Opens a session at the address chosen in cbWebServiceURL, using an application name built as
    ''' Product/Computer@Domain:User. Returns True at once if the engine already holds a session id,
    ''' so the query loop can call it at the top of every pass in session mode. Failures and
    ''' exceptions clear _SessionID and return False.
    ''' </summary>
    Private Function SessionStart() As Boolean
        ' ** Start a Agora.Gateway session defined in panel
        Dim ConfirmMessage As String
        Dim FeedBackMessage As String
        Dim ApplicationName As String

        Try
            FeedBackMessage = ""
            ConfirmMessage = ""

            ' ** Combine Application Name, WorkStation and Logon credentials to create a 
            ' ** unique session id
            ApplicationName = (Application.ProductName & "/" & _
                                 SystemInformation.ComputerName & "@" & _
                                 SystemInformation.UserDomainName & ":" & _
                                 SystemInformation.UserName)

            ' ** Check if already logged on.
            If oAgora.System.SessionID <> "" Then
                Return True
            End If

            ' ** Start Agora.Gateway
            If Not oAgora.System.SessionStart(9, FeedBackMessage, cbWebServiceURL.Text, ApplicationName) Then
                ' On failure the id is cleared and the text box is emptied before the message box;
                ' DoEvents lets it repaint first.
                _SessionID = ""
                txSessionID.Text = _SessionID
                Application.DoEvents()
                MessageBox.Show(FeedBackMessage, "Error Start", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Return False
            Else
                ' The id is copied from the engine so it can be shown and stamped into stats
                ' samples.
                _SessionID = oAgora.System.SessionID
                txSessionID.Text = _SessionID
                Application.DoEvents()
            End If
            Return True

        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            _SessionID = ""
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Closes any open paged result first, then shuts down the session and resets the buttons to
    ''' the no-session state. A shutdown that reports failure is shown but still returns True, so
    ''' the session-mode loop goes on. Only an exception makes it return False.
    ''' </summary>
    Private Function SessionClose() As Boolean
        Dim ConfirmMessage As String = ""

        Try
            ' The page handle is closed before the shutdown call and cleared, so no later code
            ' tries to close it again.
            If _PageHandle <> "" Then
                oAgora.Fenteno.Query.PageHandleClose(_PageHandle)
                _PageHandle = ""
            End If

            If Not oAgora.System.SessionShutdown(ConfirmMessage) Then
                oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "Failed to shutdown")
            End If
            _SessionID = ""
            txSessionID.Text = _SessionID
            cmSessionEnd.Enabled = False
            cmSessionStart.Enabled = True
            cmPing.Enabled = False
            Application.DoEvents()

            Return True
        Catch ex As Exception
            _SessionID = ""
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Button handler also called directly with Nothing arguments: after a failed logon, from the
    ''' closing handler, and by the supervisor for each worker. It repeats the button resets after
    ''' SessionClose so they still happen when SessionClose threw or returned early.
    ''' </summary>
    Private Sub cmSessionEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSessionEnd.Click
        Dim ConfirmMessage As String = ""

        ' ** End the session
        Try
            SessionClose()
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
        txSessionID.Text = ""
        cmSessionEnd.Enabled = False
        cmSessionStart.Enabled = True
        cmPing.Enabled = False

    End Sub

    ''' <summary>
    ''' Marks each query tab: enabled queries get a leading * and the form's colour, disabled ones
    ''' plain Qn on light yellow. Tab page n is used for query n, so page 0 is left untouched and
    ''' tabQueries needs at least nine pages. It is called on load, on every checkbox change and
    ''' after clearing.
    ''' </summary>
    Private Sub QueryStatesUpdate()
        Dim QueryEnabled(0 To 10) As Boolean
        Dim n As Integer
        Dim t As TabPage

        QueryEnabled(1) = ckQueryEnabled1.Checked
        QueryEnabled(2) = ckQueryEnabled2.Checked
        QueryEnabled(3) = ckQueryEnabled3.Checked
        QueryEnabled(4) = ckQueryEnabled4.Checked
        QueryEnabled(5) = ckQueryEnabled5.Checked
        QueryEnabled(6) = ckQueryEnabled6.Checked
        QueryEnabled(7) = ckQueryEnabled7.Checked
        QueryEnabled(8) = ckQueryEnabled8.Checked

        For n = 1 To 8
            t = tabQueries.TabPages(n)
            If Not QueryEnabled(n) Then
                t.BackColor = Color.LightYellow
                t.Text = "Q" & n
            Else
                t.Text = "*Q" & n
                t.BackColor = Me.BackColor
            End If
            t = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Runs for the supervisor and for every worker tester when it is shown. It fills the panel
    ''' with default service addresses, parameters and eight sample queries, and
    ''' StartMultipleThreads then overwrites these on workers.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmSessionEnd.Enabled = False
        cmStopThread.Visible = False
        Me.Text = _WindowTitle

        cbWebServiceURL.Items.Add("LocalClient")
        cbWebServiceURL.Items.Add("http://localhost/Agora.WS/Alrivik.asmx")
        cbWebServiceURL.Items.Add("http://server.example/Agora.WS/Alrivik.asmx")
        cbWebServiceURL.Text = "http://localhost/Agora.WS/Alrivik.asmx"

        ' Turns off the cross-thread check for all controls. A worker's query loop runs on its own
        ' thread and sets labels, buttons and the progress bar of its window directly.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        ' Default values for @P1 and @P2; @P3 is blank, so any query that uses it compares against
        ' empty text.
        TxParm1.Text = "PKP"
        txParm2.Text = "DEM"
        txParm3.Text = ""

        ' The sample queries use the placeholders @P1 and @P2, which cmStart_Click replaces with
        ' the panel values before any query runs.
        TxQuery1.Text = "SELECT [/CA/AccTyp],[/CA/Cde],[/CA/Nme],[/CA/Susp],[/CA/A0/Cde],[/CA/A0/LkUp]" & vbCrLf & _
                        "FROM [SS5.CA]" & vbCrLf & _
                        "WHERE [DbC]='@P1' AND [/CA/AccTyp]='<ALL>' " & vbCrLf & _
                        "AND [/CA/Cde] BETWEEN '10000' AND '4000'"
        TxQuery2.Text = "SELECT [/CA/AccTyp],[/CA/Cde],[/CA/Nme],[/CA/Susp],[/CA/A0/Cde],[/CA/A0/LkUp]" & vbCrLf & _
                        "FROM [SS4.CA]" & vbCrLf & _
                        "WHERE [DbC]='@P2' AND [/CA/AccTyp]='<ALL>' " & vbCrLf & _
                        "AND [/CA/Cde] BETWEEN '10000' AND '4000'"

        TxQuery3.Text = "SET PAGESIZE 100 " & vbCrLf & _
                        "SELECT TOP 1000 [/LA/AccCde],[/LA/Prd], [/LA/JnlNo], [/LA/JnlLn], [/LA/BseAmt]" & vbCrLf & _
                        "FROM [SS4.LA]" & vbCrLf & _
                        "WHERE [DbC]='@P2' AND [/LA/Ldg]='A'"
        TxQuery4.Text = "SET PAGESIZE 100" & vbCrLf & _
                        "SELECT  TOP 1000 [/LA/AccCde],[/LA/Prd], [/LA/JnlNo], [/LA/JnlLn], [/LA/BseAmt]" & vbCrLf & _
                        "FROM [SS5.LA]" & vbCrLf & _
                        "WHERE [DbC]='@P1' AND [/LA/Ldg]='A'"
        TxQuery5.Text = "SELECT SUM([/LA/BseAmt])" & vbCrLf & _
                        "FROM [SS4.LA]" & vbCrLf & _
                        "WHERE [DbC]='@P2' AND [/LA/Ldg]='A' AND [/LA/AccCde]='10000'"
        TxQuery6.Text = "SELECT SUM([/LA/BseAmt])" & vbCrLf & _
                        "FROM [SS5.LA]" & vbCrLf & _
                        "WHERE [DbC]='@P1' AND [/LA/Ldg]='A' AND [/LA/AccCde]='10000'"
        TxQuery7.Text = "SELECT *" & vbCrLf & _
                        "FROM [SS4.BK]" & vbCrLf & _
                        "WHERE [DbC]='@P2'"
        TxQuery8.Text = "SELECT *" & vbCrLf & _
                        "FROM [SS5.BK]" & vbCrLf & _
                        "WHERE [DbC]='@P1'"

        QueryStatesUpdate()

    End Sub

    ''' <summary>
    ''' Decides whether the window may close. On a supervisor with workers running it returns at
    ''' once. While a run is active (Start disabled), the close is cancelled and the stop flag set
    ''' instead, so the user must close again once the loop has ended. Otherwise it ends the
    ''' session, closes any page handle and shuts down.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, _
                        ByVal e As System.ComponentModel.CancelEventArgs) _
                        Handles Me.Closing
        Try
            ' ** Cancel the close process if executing multi-threads
            If cmStopThread.Visible Then
                Exit Sub
            End If

            ' ** Stop any running process before closing
            If Not cmStart.Enabled Then
                ' Cancelling keeps the window and its loop alive; the loop sees the Stop tag at
                ' its next check and enables Start again.
                Beep()
                cmStop.Tag = "Stop"
                Application.DoEvents()
                e.Cancel = True
                Exit Sub
            End If

            ' ** Shutdown and end any processing
            If oAgora.System.SessionID <> "" Then
                cmSessionEnd_Click(Nothing, Nothing)
            End If

            If _PageHandle <> "" Then
                oAgora.Fenteno.Query.PageHandleClose(_PageHandle)
            End If
            Dim ConfirmMessage As String = ""
            oAgora.System.SessionShutdown(ConfirmMessage)

        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Main query loop. It reads delays, query texts, parameters and enabled flags from the panel
    ''' once, then steps through queries 1 to 8 in turn, running each enabled, non-empty one and
    ''' counting rows through DisplayResults, until cmStop.Tag is non-empty or a step fails. Session
    ''' mode opens and closes a session around every pass, and session or logon mode logs on and off
    ''' around every pass. Rates are shown every 10 seconds; worker testers also write performance
    ''' counters after each query and record LogStats samples.
    ''' </summary>
    Private Sub cmStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmStart.Click
        Dim rs As New csDtoRecordSet
        Dim n As Long = 0
        Dim TotalSeconds As Double
        Dim CounterMilliSeconds As Double
        Dim SleepMilliSeconds As Integer
        Dim LastTime As DateTime
        Dim CounterTime As DateTime
        Dim Good As Double
        Dim TotalGood As Double
        ' It starts at 0 and steps 1, 2 … 8, then back to 1, so the queries run in a fixed
        ' rotation.
        Dim RandomQuery As Int16
        Dim QueryResult As String
        Dim QueryFeedBacks As csDtoQueryFeedBackList
        Dim QueryNo As Int16
        Dim n1 As Integer
        Dim z As Integer
        ' Alternates the rate labels' colour on each 10-second update, so a new value shows even
        ' when it equals the old one.
        Dim RateChange As Boolean

        Try
            ' Clearing the Tag arms the loop; any non-empty value, whether from Stop, a failed
            ' query, paging or the close handler, ends it.
            cmStop.Tag = ""
            cmStop.Enabled = True

            ' ** Initalize Progress Bar
            If _ShowProgressBar Then
                pgBar.Value = 0
                pgBar.Maximum = 100
            End If

            ' ** Control Buttons
            cmStart.Enabled = False

            ' ** Stop Counters
            LbRate.Text = ""
            LbRateRecords.Text = ""
            _RecordsCount = 0
            _RecordsCountThread = 0

            ' ** Number of milliseconds to sleep between each query
            SleepMilliSeconds = CInt(Val(TxDelay.Text))
            ' Val reads the leading number and gives 0 for text that is not a number, so a blank
            ' box means no delay.
            _PageDelayIfNotReady = CInt(Val(txPageDelayIfNotReady.Text))

            ' ** Start Pooling connections and Logon
            If cmSessionStart.Enabled Then
                ' When no session is open yet, the session is started and the user logged on
                ' before any query runs.
                LbStats.Text = "Starting Session"
                Application.DoEvents()
                cmSessionStart_Click(Nothing, Nothing)
            End If
            ' ** Start timers ready to execute query and sleep
            Application.DoEvents()
            ' End Session is disabled for the whole run so the session is not closed under the
            ' running loop.
            cmSessionEnd.Enabled = False
            LbStats.Text = "Starting Queries"
            _StartTime = Now
            LastTime = Now
            CounterTime = Now

            ' ** Get Any Relevant Text
            _Querys(1) = Trim(TxQuery1.Text)
            _Querys(2) = Trim(TxQuery2.Text)
            _Querys(3) = Trim(TxQuery3.Text)
            _Querys(4) = Trim(TxQuery4.Text)
            _Querys(5) = Trim(TxQuery5.Text)
            _Querys(6) = Trim(TxQuery6.Text)
            _Querys(7) = Trim(TxQuery7.Text)
            _Querys(8) = Trim(TxQuery8.Text)

            ' ** Resolve Parameters @P1,@P2,@P3,@P4,@P5 etc
            For n1 = 1 To 8
                ' Plain text substitution from @P1 to @P5. A parameter value that itself contains
                ' a later placeholder, such as @P3 inside @P1's value, is replaced again by the
                ' later passes.
                _Querys(n1) = Replace(_Querys(n1), "@P1", TxParm1.Text)
                _Querys(n1) = Replace(_Querys(n1), "@P2", txParm2.Text)
                _Querys(n1) = Replace(_Querys(n1), "@P3", txParm3.Text)
                _Querys(n1) = Replace(_Querys(n1), "@P4", TxParm4.Text)
                _Querys(n1) = Replace(_Querys(n1), "@P5", TxParm5.Text)
            Next

            ' ** Get Enabled State
            _QuerysEnabled(1) = ckQueryEnabled1.Checked
            _QuerysEnabled(2) = ckQueryEnabled2.Checked
            _QuerysEnabled(3) = ckQueryEnabled3.Checked
            _QuerysEnabled(4) = ckQueryEnabled4.Checked
            _QuerysEnabled(5) = ckQueryEnabled5.Checked
            _QuerysEnabled(6) = ckQueryEnabled6.Checked
            _QuerysEnabled(7) = ckQueryEnabled7.Checked
            _QuerysEnabled(8) = ckQueryEnabled8.Checked

            ' ** Show Progress Bar Selection
            _ShowProgressBar = ckShowProgressBar.Checked

            ' ** Thread Instance Perfomance counters will be created here
            If _ThreadMode Then
                ' Created only for worker testers, with instance "ALL" on this machine; the
                ' category named by _PERFORMANCE_CAT has to exist, and CreatePerfCounters makes
                ' it. Where the machine keeps no such counters the run goes on without them.
                Try
                    CounterQueryPerSec = New PerformanceCounter(_PERFORMANCE_CAT, "Queries P/Sec", "ALL", My.Computer.Name)
                    CounterRecordsPerSec = New PerformanceCounter(_PERFORMANCE_CAT, "Records P/Sec", "ALL", My.Computer.Name)
                Catch
                    CounterQueryPerSec = Nothing
                    CounterRecordsPerSec = Nothing
                End Try
            End If

            ' Each pass runs at most one query. When the query at the current index is disabled or
            ' empty, the pass still does the logon and session steps and then moves on to the next
            ' index.
            Do While cmStop.Tag = ""
                ' ** Track the number of Loops
                n += 1

                ' ** Session Mode - Start Session and Then Logon
                ' ** Reseting Session might not be necessary as Agora Will detect
                ' ** Session close and restart.
                ' ** Even though we dont end threads within the session, High Volume
                ' ** and Mixed application may have thread/pooling affinity to the session.
                If CkSessionMode.CheckState = CheckState.Checked Then
                    ' A failed session start ends the run.
                    If Not SessionStart() Then
                        Exit Do
                    End If
                End If

                ' ** Session Mode or Logon Mode: Check Logon Credentials
                ' ** Ensure that a user is loggedon to enure that Queries execute.
                ' ** Reseting Logon is nessecary, as Gateway will detect User Logout
                ' ** and restart
                If CkSessionMode.CheckState = CheckState.Checked Or _
                           CkLogonMode.CheckState = CheckState.Checked Then
                    ' Both modes log off at the end of each pass, so this is where the next logon
                    ' is made.
                    If Not UserLogon() Then
                        Exit Do
                    End If
                End If

                ' ** Enable ProcessEvents
                ' ** This method run async events in the same thread
                ' ** this does does execute Asynchronusly.
                Application.DoEvents()

                ' ** Select the next Query [Value=1 - 8]
                ' ** Duplicating the same query detects PageHandle re-Use
                RandomQuery += 1
                If RandomQuery > 8 Then
                    RandomQuery = 1
                End If

                ' ** Include enabled selected queries
                If _Querys(RandomQuery) <> "" And _QuerysEnabled(RandomQuery) Then

                    QueryResult = _Querys(RandomQuery)
                    LbStats.Text = "Query " & RandomQuery
                    ' The delay comes before the query, so with a 250 ms delay each query waits
                    ' 250 ms first and the measured rate includes that wait.
                    If SleepMilliSeconds > 0 Then
                        Sleep(SleepMilliSeconds)
                    End If

                    ' ** Execute Agora.Gateway Query
                    QueryFeedBacks = oAgora.Fenteno.Query.ExecuteSQL(QueryResult, rs)

                    ' ** Check for communications errors
                    If Not QueryFeedBacks.Item Is Nothing Then
                        ' Any feedback item is treated as fatal: each one is shown with the query
                        ' text, and the run stops.
                        For QueryNo = 0 To UBound(QueryFeedBacks.Item)
                            oAgora.Debug.ShowError("Query " & RandomQuery & " Feedback error", _
                                           QueryFeedBacks.Item(QueryNo).UserMessage & vbLf & _
                                           QueryFeedBacks.Item(QueryNo).DeveloperMessage & vbLf & _
                                           QueryResult)
                        Next
                        ' ** Prevent Another Query Loop
                        cmStop.Tag = "Stop"
                        Exit Do
                    End If

                    ' ** Display / Retrieve records
                    If DisplayResults(rs, RandomQuery) Then
                        ' DisplayResults returns True when it met an error and has already set the
                        ' stop flag.
                        Exit Do
                    End If

                    ' ** Record a successful Loop
                    Good += 1
                    TotalGood += 1

                    ' ** Calculate Time Since a number of loops
                    ' ** IF 10 Seconds has passed, then process counters and stats
                    TotalSeconds = Now.Subtract(LastTime).TotalSeconds
                    ' Keeps the rate divisions below from dividing by a zero elapsed time.
                    If TotalSeconds = 0 Then
                        TotalSeconds = 0.000001
                    End If

                    ' CounterMilliSeconds is in milliseconds, hence the * 1000 below. In thread mode
                    ' TotalGood and the clock are reset after every write, so each write covers
                    ' only the last query: one query over 250 ms gives 1 / 250 * 1000 = 4 queries
                    ' per second.
                    CounterMilliSeconds = Now.Subtract(CounterTime).TotalMilliseconds
                    If _ThreadMode And CounterMilliSeconds <> 0 And CounterQueryPerSec IsNot Nothing Then
                        Try
                            CounterQueryPerSec.ReadOnly = False
                            ' Each value goes first to the instance named by this worker's number
                            ' and then to the shared ALL instance. Because a raw value is
                            ' overwritten, ALL holds whichever worker wrote last, not a sum.
                            CounterQueryPerSec.InstanceName = _ThreadID
                            ' RawValue is a whole number, so the rate is rounded on assignment: 3
                            ' queries over 800 ms give 3.75, stored as 4.
                            CounterQueryPerSec.RawValue = (TotalGood / CounterMilliSeconds * 1000)
                            CounterQueryPerSec.RawValue = (TotalGood / CounterMilliSeconds * 1000)
                            CounterQueryPerSec.InstanceName = "ALL"
                            CounterQueryPerSec.RawValue = (TotalGood / CounterMilliSeconds * 1000)

                            CounterRecordsPerSec.ReadOnly = False
                            CounterRecordsPerSec.InstanceName = _ThreadID
                            CounterRecordsPerSec.RawValue = (_RecordsCountThread / CounterMilliSeconds * 1000)
                            CounterRecordsPerSec.InstanceName = "ALL"
                            CounterRecordsPerSec.RawValue = (_RecordsCountThread / CounterMilliSeconds * 1000)
                        Catch
                            ' Where the machine takes no writes to these counters (Mono keeps none of its
                            ' own), the run goes on without them.
                            CounterQueryPerSec = Nothing
                            CounterRecordsPerSec = Nothing
                        End Try

                        ' ** Flip HeartBeat (0 or 1)
                        _HeartBeat = Not _HeartBeat
                        ' Resetting here makes each counter write cover only the span since the
                        ' previous write.
                        TotalGood = 0
                        _RecordsCountThread = 0

                        CounterTime = Now
                    End If

                    ' The displayed rates use Good and _RecordsCount over the whole window; for
                    ' example, 42 queries and 8400 rows in 10.5 s show 4.0000 queries and
                    ' 8400/10.5 = 800.00 rows per second.
                    If TotalSeconds >= 10 Then
                        ' ** Stats are updated and displayed in the Parent Form
                        ' ** Every 10 seconds
                        pcRefresh.Visible = True
                        Application.DoEvents()
                        LbRate.Text = Format(Good / TotalSeconds, "0.0000") & " queries per sec"
                        LbRateRecords.Text = Format(_RecordsCount / TotalSeconds, "0.00") & " rows per sec"

                        ' ** Loadtesting Threads will log stats into a LoadTest results 
                        ' ** separate from the parent (Supervisor) instance
                        If _ThreadMode Then
                            ' _StatsCount and _StatsMax both start at 0, so the first sample grows
                            ' the array to 0..20 and the 21st to 0..40. A reset by the
                            ' supervisor's log refresh keeps the array and refills it from 1.
                            _StatsCount += 1
                            If _StatsCount > _StatsMax Then
                                ' ** Stats will be logged with a ThreadID to log file.
                                _StatsMax += 20
                                ReDim Preserve _Stats(0 To _StatsMax)
                            End If
                            _Stats(_StatsCount) = New LogStats
                            _Stats(_StatsCount).QueriesPerSecond = (Good / TotalSeconds)
                            _Stats(_StatsCount).RecordsPerSecond = (_RecordsCount / TotalSeconds)
                            _Stats(_StatsCount).ThreadID = _ThreadID
                            _Stats(_StatsCount).TimeStamp = Now
                            _Stats(_StatsCount).SessionID = _SessionID
                            _Stats(_StatsCount).Queries = ""
                            ' Built from the enabled flags read at start, so every sample of one
                            ' run carries the same list.
                            For z = 1 To 8
                                If _QuerysEnabled(z) Then
                                    If _Stats(_StatsCount).Queries = "" Then
                                        _Stats(_StatsCount).Queries &= z.ToString
                                    Else
                                        _Stats(_StatsCount).Queries &= "/" & z.ToString
                                    End If
                                End If
                            Next
                            _Stats(_StatsCount).Queries = "[" & _Stats(_StatsCount).Queries & "]"
                            Me.Text = _WindowTitle & " " & LbRate.Text & " " & LbRateRecords.Text

                        End If


                        ' ** Trigger a Rate change (0 or 1)
                        RateChange = Not RateChange
                        If RateChange Then
                            LbRate.ForeColor = LbChange.ForeColor
                            LbRateRecords.ForeColor = LbChange.ForeColor
                        Else
                            LbRate.ForeColor = TxDelay.ForeColor
                            LbRateRecords.ForeColor = TxDelay.ForeColor
                        End If

                        ' LastTime is taken after the display work, so the time spent updating is
                        ' left out of every window.
                        Good = 0
                        _RecordsCount = 0
                        pcRefresh.Visible = False
                        Application.DoEvents()
                        LastTime = Now
                    End If

                End If

                ' ** Auto Logout of user
                If CkSessionMode.CheckState = CheckState.Checked Or _
                           CkLogonMode.CheckState = CheckState.Checked Then
                    ' A logoff that returns False, including when no user was logged on, ends the
                    ' run.
                    If Not UserLogoff() Then
                        Exit Do
                    End If
                End If

                ' ** End the session
                If CkSessionMode.CheckState = CheckState.Checked Then
                    ' In session mode the next pass opens a fresh session through SessionStart.
                    If Not SessionClose() Then
                        Exit Do
                    End If
                End If

            Loop

        Catch ex As Exception
            ' An exception ends the run and falls through to the button resets below.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        If oAgora.System.SessionID <> "" Then
            cmStart.Enabled = False
            cmSessionEnd.Enabled = True
        Else
            cmStart.Enabled = True
            cmSessionEnd.Enabled = False
        End If

        ' ** Enable Queries for Manual Queries
        cmStart.Enabled = True
        cmStop.Enabled = False

    End Sub

    ''' <summary>
    ''' Sets the shared stop flag read by cmStart_Click and DisplayResults. The running loop notices
    ''' it at its next check, which may come only after the current query or page returns. The
    ''' supervisor calls this on each worker directly, and no beep is made there.
    ''' </summary>
    Private Sub cmStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmStop.Click
        cmStop.Tag = "Stop"
        If Not _ThreadMode Then
            Beep()
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Counts the rows of a query result and, for a paged result, fetches every remaining page in
    ''' turn, adding each page's rows to both row counters. Returns True after an error or
    ''' exception, with the stop flag already set. False means the caller may count the query as
    ''' done: this includes a result with no rows, and paging ended by the stop flag or the
    ''' 15-second wait, which have already set the flag. Later pages go into a separate record set.
    ''' </summary>
    Private Function DisplayResults(ByRef rs As csDtoRecordSet, ByVal QueryIndex As Int16) As Boolean
        Dim PageNo As Integer
        Dim LastPage As Boolean
        Dim ManualClose As Boolean
        Dim PageDelay As Integer
        Dim Wait As Boolean
        Dim DelayStart As DateTime
        Dim QueryFeedBacks As csDtoQueryFeedBackList
        Dim NextList As csDtoRecordSet
        Dim FeedBackNo As Int16

        ' Cleared at entry; it holds a value only while pages of this result are being fetched.
        _PageHandle = ""

        Try
            ' ** Increment Progress Bar Value to show action by user
            If _ShowProgressBar Then
                ' Wraps to 0 at the maximum, so the bar cycles instead of overflowing; each query
                ' and each page moves it one step.
                If pgBar.Value = pgBar.Maximum Then
                    pgBar.Value = 0
                End If
                pgBar.Value += 1
            End If

            ' Unpaged result: the row count is the upper bound of Item plus one, so bounds 0 to 49
            ' add 50 rows.
            If rs.Page.Active = False Then
                If rs.Item Is Nothing Then
                    ' ** No Results were retrieved
                    Return False
                Else
                    ' ** In list height
                    _RecordsCount += _
                    UBound(rs.Item) + 1
                    _RecordsCountThread += _
                    UBound(rs.Item) + 1
                End If
            Else
                ' ** Table retrieval was page, get each page in turn.
                PageDelay = CInt(Val(txPageDelay.Text))

                ' The first page is already in rs; its number, last-page flag and manual-close
                ' flag seed the loop that fetches the rest.
                _PageHandle = rs.Page.Handle
                PageNo = rs.Page.No
                LastPage = rs.Page.LastPage
                ManualClose = rs.Page.ManualClose

                ' ** new RecordSet Instead of Reusing old object
                NextList = New csDtoRecordSet

                ' ** Get next PageCall
                Do While LastPage = False
                    ' Page numbers carry on from the first page, so a result that arrived as page
                    ' 1 asks next for page 2.
                    PageNo += 1
                    ' **PageGet is Asynchronus. DoEvents executes completion of the thread
                    Wait = False
                    ' The 15-second limit is measured from before the page delay, so a long page
                    ' delay counts against it.
                    DelayStart = Now
                    If PageDelay > 0 Then

                        Sleep(PageDelay)
                    End If
                    ' PageGet is polled until it sets Wait to True, meaning the page is in
                    ' NextList. Between polls DoEvents runs and the loop sleeps
                    ' _PageDelayIfNotReady milliseconds.
                    While Not Wait
                        Application.DoEvents()
                        If Now.Subtract(DelayStart).TotalSeconds > 15 Then
                            oAgora.Debug.ShowError("Paging " & _PageHandle, "Next page get is not responding in a timely fassion >15 seconds")
                            cmStop.Tag = "Stop"
                            ' Exit Do leaves the outer page loop, not just this While, so the
                            ' progress step and flag reads below are skipped.
                            Exit Do
                        End If
                        QueryFeedBacks = oAgora.Fenteno.Query.PageGet(_PageHandle, PageNo, NextList, Wait)
                        ' ** Check for communications errors
                        If Not QueryFeedBacks.Item Is Nothing Then
                            For FeedBackNo = 0 To UBound(QueryFeedBacks.Item)
                                oAgora.Debug.ShowError("Feedback error in PageGet " & _PageHandle, _
                                                QueryFeedBacks.Item(FeedBackNo).DeveloperMessage)
                            Next
                            ' ** Prevent Another Query Loop
                            cmStop.Tag = "Stop"
                            GoTo exit_and_cleanup
                        End If
                        If Wait Then
                            ' Page rows are counted like an unpaged result, upper bound of Item
                            ' plus one, and also shown in the status label.
                            LbStats.Text = "Query " & QueryIndex & " Page " & PageNo & " Size " & UBound(NextList.Item) + 1

                            _RecordsCount += UBound(NextList.Item) + 1
                            _RecordsCountThread += UBound(NextList.Item) + 1
                        Else
                            ' ** Send another next request after a delay.
                            Sleep(_PageDelayIfNotReady)
                        End If
                        ' A stop requested while waiting leaves the page loop at once.
                        If cmStop.Tag <> "" Then Exit Do
                    End While

' Reached after a page arrives and also by the GoTo on feedback errors; after a GoTo, the stop flag
' ends the page loop before LastPage is read.
exit_and_cleanup:

                    ' ** Increment records on Progress Bar
                    If _ShowProgressBar Then
                        If pgBar.Value = pgBar.Maximum Then
                            pgBar.Value = 0
                        End If
                        pgBar.Value += 1
                    End If

                    If cmStop.Tag <> "" Then Exit Do
                    ' The loop's end test on the next turn uses the flags of the page just
                    ' received.
                    LastPage = NextList.Page.LastPage
                    ManualClose = NextList.Page.ManualClose
                Loop

                ' Only results flagged for manual close are closed here. A feedback error on close
                ' stops the run and returns True; otherwise the handle is simply cleared.
                If ManualClose Then
                    ' ** Close handle on server to free resources
                    QueryFeedBacks = oAgora.Fenteno.Query.PageHandleClose(_PageHandle)
                    ' ** Check for communications errors
                    If Not QueryFeedBacks.Item Is Nothing Then
                        For FeedBackNo = 0 To UBound(QueryFeedBacks.Item)
                            oAgora.Debug.ShowError("Feedback error on PageHandleClose " & _PageHandle, _
                                            QueryFeedBacks.Item(FeedBackNo).DeveloperMessage)
                        Next
                        _PageHandle = ""
                        ' ** Prevent Another Query Loop
                        cmStop.Tag = "Stop"
                        Return True
                    End If
                End If
                _PageHandle = ""

            End If

        Catch ex As Exception
            ' The message includes the page handle, which is empty when the error happened before
            ' paging began.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message & vbLf & _PageHandle)
            cmStop.Tag = "Stop"
            _PageHandle = ""
            Return True

        End Try

    End Function

    ''' <summary>
    ''' Every query checkbox handler refreshes all tab captions and colours, not just its own tab.
    ''' </summary>
    Private Sub ckQueryEnabled1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckQueryEnabled1.CheckedChanged
        QueryStatesUpdate()
    End Sub

    Private Sub ckQueryEnabled2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckQueryEnabled2.CheckedChanged
        QueryStatesUpdate()

    End Sub

    Private Sub ckQueryEnabled3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckQueryEnabled3.CheckedChanged
        QueryStatesUpdate()

    End Sub

    Private Sub ckQueryEnabled4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckQueryEnabled4.CheckedChanged
        QueryStatesUpdate()

    End Sub

    Private Sub ckQueryEnabled5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckQueryEnabled5.CheckedChanged
        QueryStatesUpdate()

    End Sub

    Private Sub ckQueryEnabled6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckQueryEnabled6.CheckedChanged
        QueryStatesUpdate()

    End Sub

    Private Sub ckQueryEnabled7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckQueryEnabled7.CheckedChanged
        QueryStatesUpdate()

    End Sub

    Private Sub ckQueryEnabled8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckQueryEnabled8.CheckedChanged
        QueryStatesUpdate()

    End Sub

    ''' <summary>
    ''' Unchecks all eight queries; each change also fires its CheckedChanged handler before the
    ''' final update.
    ''' </summary>
    Private Sub cmClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmClear.Click
        ckQueryEnabled1.Checked = False
        ckQueryEnabled2.Checked = False
        ckQueryEnabled3.Checked = False
        ckQueryEnabled4.Checked = False
        ckQueryEnabled5.Checked = False
        ckQueryEnabled6.Checked = False
        ckQueryEnabled7.Checked = False
        ckQueryEnabled8.Checked = False
        QueryStatesUpdate()

    End Sub

    ''' <summary>
    ''' The same button starts and stops a ping loop. The Static Running flag survives between
    ''' clicks, so a click during a run only sets the Static Stop flag and returns. That second
    ''' click can only be handled inside the loop's DoEvents calls, because the loop runs inside the
    ''' first click.
    ''' </summary>
    Private Sub cmPing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPing.Click
        Static [Stop] As Boolean = False
        Static Running As Boolean

        Dim Total As Double = 0
        Dim LastTime As DateTime

        Dim FeedBackMessage As String = ""
        Dim QueryResult As String
        Dim n As Integer
        Dim State As Boolean

        Try
            If Running Then
                [Stop] = True
                Exit Sub
            End If

            cmPing.Text = "Stop"
            Application.DoEvents()

            Running = True
            [Stop] = False
            LastTime = Now
            ' The ping payload is TxPingSize copies of x, so a size of 5 sends xxxxx; a blank or
            ' non-numeric size sends an empty payload.
            For n = 1 To CInt(Val(TxPingSize.Text))
                FeedBackMessage &= "x"
            Next

            Do While Not [Stop]
                Total += 1
                QueryResult = oAgora.Fenteno.System.Ping(FeedBackMessage)

                Dim ElapsedSeconds As Double = Now.Subtract(LastTime).TotalSeconds
                ' DoEvents runs only inside this 10-second branch, so a Stop click is noticed up
                ' to about 10 seconds late. For example, 230 pings over 10 s
                ' show "23.0000 p/sec".
                If ElapsedSeconds >= 10 Then
                    ' ** Slow down the display link to every 10 seconds
                    Application.DoEvents()
                    If [Stop] Then Exit Do
                    LbPingResults.Text = Format(Total / ElapsedSeconds, "0.0000") & " p/sec"
                    State = Not State
                    If State Then
                        LbPingResults.ForeColor = LbChange.ForeColor
                    Else
                        LbPingResults.ForeColor = TxDelay.ForeColor
                    End If

                    Application.DoEvents()
                    Total = 0
                    LastTime = Now
                End If

            Loop
            Running = False

            Beep()

        Catch ex As Exception
            ' Running is cleared on error so the next click starts a new loop instead of only
            ' setting Stop.
            Running = False
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
        cmPing.Text = "Start"

    End Sub

#Region "Threads"
    ''' <summary>
    ''' Opens txThreadCount worker testers, each its own frmMain in thread mode with this panel's
    ''' settings, and runs each one's query loop on a thread of its own. Returns True when no
    ''' tester was started.
    ''' </summary>
    Private Function StartMultipleThreads() As Boolean
        Dim n As Integer

        Try
            ' A blank or non-numeric count gives 0, and any count below 1 starts nothing.
            _ThreadCount = CInt(Val(txThreadCount.Text))
            If _ThreadCount < 1 Then
                _ThreadCount = 0
                Return True
            End If

            Try
                ' Counter category setup may throw without stopping the start; workers then run
                ' without counters, because their own counter creation fails.
                CreatePerfCounters()
            Catch
            End Try

            ReDim _Tester(_ThreadCount)
            ReDim _Thread(_ThreadCount)
            ' Start Threads stays disabled and Stop Threads shown from here on; Stop Threads
            ' closes this window when it is done.
            cmStartThreads.Enabled = False
            cmStopThread.Visible = True
            cmStopThread.Enabled = True

            For n = 1 To _ThreadCount
                ' Every tester's window is made and drawn on this form's thread, where the
                ' supervisor's stop handles it; only its query loop runs on a thread of its own
                ' (frmMain_Load lets that thread use the window's controls).
                _Tester(n) = New frmMain
                With _Tester(n)
                    ' Thread mode, id and title are set before Show, so the Load handler, which
                    ' sets the window text from _WindowTitle, already sees them.
                    ._ThreadMode = True
                    ._ThreadID = n
                    ._WindowTitle = _WindowTitle & " Thread " & n
                    .Show()
                    If CkMinimizeThreadWindows.Checked Then .WindowState = FormWindowState.Minimized

                    ' This panel's settings replace the tester's loaded defaults.
                    .cbWebServiceURL.Text = cbWebServiceURL.Text
                    .TxUserCode.Text = TxUserCode.Text
                    .TxUserPassword.Text = TxUserPassword.Text
                    .TxDelay.Text = TxDelay.Text
                    .txPageDelay.Text = txPageDelay.Text
                    .txPageDelayIfNotReady.Text = txPageDelayIfNotReady.Text
                    .TxParm1.Text = TxParm1.Text
                    .txParm2.Text = txParm2.Text
                    .txParm3.Text = txParm3.Text
                    .TxParm4.Text = TxParm4.Text
                    .TxParm5.Text = TxParm5.Text
                    .TxQuery1.Text = TxQuery1.Text
                    .TxQuery2.Text = TxQuery2.Text
                    .TxQuery3.Text = TxQuery3.Text
                    .TxQuery4.Text = TxQuery4.Text
                    .TxQuery5.Text = TxQuery5.Text
                    .TxQuery6.Text = TxQuery6.Text
                    .TxQuery7.Text = TxQuery7.Text
                    .TxQuery8.Text = TxQuery8.Text
                    .CkLogonMode.Checked = CkLogonMode.Checked
                    .CkSessionMode.Checked = CkSessionMode.Checked
                    .ckShowProgressBar.Checked = ckShowProgressBar.Checked
                    ' Setting these checkboxes fires each tester's CheckedChanged handlers, so its
                    ' tab captions follow the copied states.
                    .ckQueryEnabled1.Checked = ckQueryEnabled1.Checked
                    .ckQueryEnabled2.Checked = ckQueryEnabled2.Checked
                    .ckQueryEnabled3.Checked = ckQueryEnabled3.Checked
                    .ckQueryEnabled4.Checked = ckQueryEnabled4.Checked
                    .ckQueryEnabled5.Checked = ckQueryEnabled5.Checked
                    .ckQueryEnabled6.Checked = ckQueryEnabled6.Checked
                    .ckQueryEnabled7.Checked = ckQueryEnabled7.Checked
                    .ckQueryEnabled8.Checked = ckQueryEnabled8.Checked
                End With
                ' Processes pending messages so the new window paints before its loop starts on
                ' another thread.
                Application.DoEvents()

                ' The thread runs ExecuteThread on the tester instance, so that tester's own
                ' fields and oAgora are used. Background threads do not keep the process running
                ' once the foreground threads end.
                _Thread(n) = New Thread(AddressOf _Tester(n).ExecuteThread)
                _Thread(n).IsBackground = True
                _Thread(n).Start()
            Next
            Return False

        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return True
        End Try

    End Function

    Private Sub cmStartThreads_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmStartThreads.Click
        If StartMultipleThreads() Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Stops every worker, ends their sessions, then closes the supervisor window. First each
    ''' worker's stop flag is set and its Stop handler called with a 50 ms pause between workers, so
    ''' 10 workers take at least half a second before the session passes begin.
    ''' </summary>
    Private Sub cmStopThread_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmStopThread.Click
        Dim n As Integer
        Dim Count As Integer

        Me.cmStopThread.Enabled = False
        Try
            cmStopThread.Text = "Stopping Threads"
            Application.DoEvents()
            For n = 1 To _ThreadCount
                _Tester(n).cmStop.Tag = "Stop"
                _Tester(n).cmStop_Click(Nothing, Nothing)
                Application.DoEvents()
                Sleep(50)
            Next

            ' Each of the passes (five, or one per tester when there are more) ends the session of
            ' at most the first tester whose End Session button is still enabled. The wait between
            ' checks grows with the tester index: 100 ms for tester 1, 200 ms for tester 2.
            For Count = 1 To Math.Max(5, _ThreadCount)
                Application.DoEvents()
                For n = 1 To _ThreadCount
                    ' A worker's End Session button is enabled again when its loop ended with a
                    ' session still open; ending that session here also closes the worker's
                    ' window.
                    If _Tester(n).cmSessionEnd.Enabled Then
                        cmStopThread.Text = "Stopping Thread " & n.ToString
                        _Tester(n).cmSessionEnd_Click(Nothing, Nothing)
                        _Tester(n).Close()
                        Exit For
                    End If
                    ' With 3 testers and no open session left, one pass sleeps 100 + 200 + 300 =
                    ' 600 ms before the next pass.
                    Sleep(100 * n)
                Next
            Next


        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
        ' Closing the supervisor reaches frmMain_Closing, which returns at once while Stop Threads
        ' is visible.
        Me.Close()

    End Sub

#End Region

    ' ** Invoke Routine to Create Performance Counter Category
    Private Sub CreatePerfCounters()
        Dim ccd() As System.Diagnostics.CounterCreationData
        Dim i As Integer

        ' Creates the category with two counters, Queries P/Sec and Records P/Sec, only when it
        ' does not exist yet. An existing category is left as it is, whatever counters it holds.
        ' Create can throw, and StartMultipleThreads ignores that.
        If PerformanceCounterCategory.Exists(_PERFORMANCE_CAT) Then
            Exit Sub
        End If

        Dim ctrDataCltn As CounterCreationDataCollection = _
           New CounterCreationDataCollection()
        ReDim ccd(1)
        ' Create the counters for measuring batch performance
        For i = 0 To 1
            ccd(i) = New CounterCreationData()
        Next

        With ccd(0)
            .CounterName = "Queries P/Sec"
            .CounterHelp = .CounterName
            ' NumberOfItems32 shows the raw value as written, so the rates from cmStart_Click
            ' appear as whole numbers.
            .CounterType = Diagnostics.PerformanceCounterType.NumberOfItems32
        End With
        With ccd(1)
            .CounterName = "Records P/Sec"
            .CounterHelp = .CounterName
            .CounterType = Diagnostics.PerformanceCounterType.NumberOfItems32
        End With
        ' Add the counters to the collection
        For i = 0 To 1
            Try
                ctrDataCltn.Add(ccd(i))
            Catch
            End Try
        Next

        Try
            PerformanceCounterCategory.Delete(_PERFORMANCE_CAT)
        Catch
        End Try

        PerformanceCounterCategory.Create(_PERFORMANCE_CAT, _
               "A set of counters for the accounting application", _
               ctrDataCltn)

    End Sub

    ''' <summary>
    ''' Gathers every worker's pending LogStats samples into the list view and the clipboard. After
    ''' copying, each worker's _StatsCount is reset, so the next refresh adds only newer samples,
    ''' while _LogBuffer keeps all text so far. Resetting it inside the inner loop does not shorten
    ''' that loop, because a For bound is evaluated once when the loop starts.
    ''' </summary>
    Private Sub cmRefreshLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmRefreshLog.Click
        Dim Buffer As String = ""
        Dim n As Integer
        Dim n1 As Integer


        ' The header row is added only on the first refresh.
        If _LogBuffer = "" Then
            _LogBuffer = "Thread" & vbTab & _
                        "Session ID" & vbTab & _
                        "Time" & vbTab & _
                        "Queries" & vbTab & _
                        "Rec/Sec" & vbTab & _
                        "Q/Sec" & vbCrLf
        End If

        Dim itm As ListViewItem

        Me.lvLog.AllowColumnReorder = True

        ' *** Set the view to show details.
        Me.lvLog.View = View.Details

        ' *** Sort in Decending Order.
        Me.lvLog.Sorting = System.Windows.Forms.SortOrder.Descending

        With lvLog.Columns
            ' ** Set the Column Headers
            If .Count = 0 Then
                ' The first column holds the time-and-thread key built below, and the list's
                ' descending sort uses it.
                .Add("Sort", 90)
                .Add("Thread", 50)
                .Add("Session ID", 140)
                .Add("Time", 70)
                .Add("Queries", 120)
                .Add("Rec/Sec", 80, HorizontalAlignment.Right)
                .Add("Q/Sec", 80, HorizontalAlignment.Right)
            End If
        End With

        ' ** Write all stats into a LogBuffer
        For n = 1 To _ThreadCount
            For n1 = 1 To _Tester(n)._StatsCount
                ' Each sample becomes one tab-separated clipboard line and one list row keyed by
                ' time as HHmmss plus the three-digit thread, so 02:15:07 on thread 4 gives the
                ' key "021507004". The list sorts these keys descending as text.
                Buffer &= Format(_Tester(n)._Stats(n1).ThreadID, "000") & vbTab & _
                        _Tester(n)._Stats(n1).SessionID & vbTab & _
                        Format(_Tester(n)._Stats(n1).TimeStamp, "HH:mm:ss") & vbTab & _
                        _Tester(n)._Stats(n1).Queries & vbTab & _
                        Format(_Tester(n)._Stats(n1).RecordsPerSecond, "0.0000") & vbTab & _
                        Format(_Tester(n)._Stats(n1).QueriesPerSecond, "0.0000") & vbCrLf
                ' ** Set the Column Text
                itm = lvLog.Items.Add(Format(_Tester(n)._Stats(n1).TimeStamp, "HHmmss") & Format(_Tester(n)._Stats(n1).ThreadID, "000"))
                itm.SubItems.Add(_Tester(n)._Stats(n1).ThreadID)
                itm.SubItems.Add(_Tester(n)._Stats(n1).SessionID)
                itm.SubItems.Add(Format(_Tester(n)._Stats(n1).TimeStamp, "HH:mm:ss"))
                itm.SubItems.Add(_Tester(n)._Stats(n1).Queries)
                itm.SubItems.Add(Format(_Tester(n)._Stats(n1).RecordsPerSecond, "0.0000"))
                itm.SubItems.Add(Format(_Tester(n)._Stats(n1).QueriesPerSecond, "0.0000"))
                _Tester(n)._StatsCount = 0
            Next
        Next

        ' ** Save into the LogBuffer
        _LogBuffer &= Buffer

        ' ** Present the results in the clipboard
        Clipboard.SetText(_LogBuffer)

    End Sub

#Region "Agora: LoadTester Class"
    ''' <summary>
    ''' One saved query text and its enabled flag, stored in panel order as queries 1 to 8.
    ''' </summary>
    <Serializable()> _
    Public Class csAgoraLoadTesterQueryItem
        Public Enabled As Boolean = True
        Public Text As String = ""
    End Class

    <Serializable()> _
    Public Class csAgoraLoadTesterParmItem
        Public Value As String = ""
    End Class

    ''' <summary>
    ''' Settings document written and read with XmlSerializer, which uses the public fields and
    ''' parameterless constructors these classes have.
    ''' </summary>
    <Serializable()> _
    Public Class csAgoraLoadTester
        Public QueryCount As Integer = 0
        Public UserName As String = ""
        Public Password As String = ""
        Public QueryDelay As Long = 0
        Public PageDelay As Long = 0
        Public PageDelayIfNotReady As Long = 0
        Public LogonLogoffForEachQuery As Boolean
        Public CreateNewSessionForEachQuery As Boolean
        Public ShowProgressBar As Boolean
        Public MinimizeWindows As Boolean
        Public ThreadCount As Integer
        Public QueryItem() As csAgoraLoadTesterQueryItem
        Public ParmCount As Integer = 0
        Public ParmItem() As csAgoraLoadTesterParmItem

        ''' <summary>
        ''' Appends one item and returns it; after the first call QueryCount is 1 and QueryItem
        ''' spans 0 to 0, after the second 0 to 1.
        ''' </summary>
        Public Function AddQuery(ByVal Value As String, ByVal Enabled As Boolean) _
                As csAgoraLoadTesterQueryItem
            QueryCount += 1
            ReDim Preserve QueryItem(0 To QueryCount - 1)
            QueryItem(QueryCount - 1) = New csAgoraLoadTesterQueryItem
            QueryItem(QueryCount - 1).Text = Value
            QueryItem(QueryCount - 1).Enabled = Enabled
            Return QueryItem(QueryCount - 1)
        End Function
        ''' <summary>
        ''' Grows ParmItem the same way, one slot per call, keeping ParmCount equal to its length.
        ''' </summary>
        Public Function AddParm(ByVal Value As String) As csAgoraLoadTesterParmItem
            ParmCount += 1
            ReDim Preserve ParmItem(0 To ParmCount - 1)
            ParmItem(ParmCount - 1) = New csAgoraLoadTesterParmItem
            ParmItem(ParmCount - 1).Value = Value
            Return ParmItem(ParmCount - 1)
        End Function

    End Class

#End Region

    ''' <summary>
    ''' Copies the panel into a csAgoraLoadTester and writes it as XML to the chosen file;
    ''' cancelling the dialog writes nothing. Queries and parameters are added in panel order, and
    ''' cmLoadQueryFile_Click reads items 0 to 7 and 0 to 4 back by position.
    ''' </summary>
    Private Sub cmSaveQueryFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSaveQueryFile.Click
        Dim LoadTester As csAgoraLoadTester

        Try
            If _FileName = "" Then
                _FileName = "LoadTest000.xml"
            End If

            dlgSaveQueryFile.FileName = _FileName
            If dlgSaveQueryFile.ShowDialog() <> DialogResult.OK Then Exit Sub
            _FileName = dlgSaveQueryFile.FileName

            LoadTester = New csAgoraLoadTester
            LoadTester.UserName = TxUserCode.Text
            LoadTester.Password = TxUserPassword.Text
            ' Val gives 0 for non-numeric text, so blank delays are saved as 0.
            LoadTester.QueryDelay = CLng(Val(TxDelay.Text))
            LoadTester.PageDelay = CLng(Val(txPageDelay.Text))
            LoadTester.PageDelayIfNotReady = CLng(Val(txPageDelayIfNotReady.Text))
            LoadTester.LogonLogoffForEachQuery = CkLogonMode.Checked
            LoadTester.CreateNewSessionForEachQuery = CkSessionMode.Checked
            LoadTester.ShowProgressBar = ckShowProgressBar.Checked
            LoadTester.MinimizeWindows = CkMinimizeThreadWindows.Checked
            LoadTester.ThreadCount = CInt(Val(txThreadCount.Text))

            LoadTester.AddQuery(TxQuery1.Text, ckQueryEnabled1.Checked)
            LoadTester.AddQuery(TxQuery2.Text, ckQueryEnabled2.Checked)
            LoadTester.AddQuery(TxQuery3.Text, ckQueryEnabled3.Checked)
            LoadTester.AddQuery(TxQuery4.Text, ckQueryEnabled4.Checked)
            LoadTester.AddQuery(TxQuery5.Text, ckQueryEnabled5.Checked)
            LoadTester.AddQuery(TxQuery6.Text, ckQueryEnabled6.Checked)
            LoadTester.AddQuery(TxQuery7.Text, ckQueryEnabled7.Checked)
            LoadTester.AddQuery(TxQuery8.Text, ckQueryEnabled8.Checked)

            LoadTester.AddParm(TxParm1.Text)
            LoadTester.AddParm(txParm2.Text)
            LoadTester.AddParm(txParm3.Text)
            LoadTester.AddParm(TxParm4.Text)
            LoadTester.AddParm(TxParm5.Text)

            Dim s As New System.Xml.Serialization.XmlSerializer(GetType(csAgoraLoadTester))
            Dim w As New System.IO.StreamWriter(_FileName)
            s.Serialize(w, LoadTester)
            w.Close()

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Reads a settings file written by the save handler and copies every field back into the
    ''' panel. The file must hold at least eight queries and five parameters; with fewer, an index
    ''' lookup throws partway, the message box shows the error, and the fields set before that point
    ''' keep their new values.
    ''' </summary>
    Private Sub cmLoadQueryFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmLoadQueryFile.Click
        Dim LoadTester As csAgoraLoadTester

        Try
            If _FileName = "" Then
                _FileName = "LoadTest000.xml"
            End If

            dlgOpenQueryFile.FileName = _FileName
            If dlgOpenQueryFile.ShowDialog() <> DialogResult.OK Then Exit Sub
            _FileName = dlgOpenQueryFile.FileName

            LoadTester = New csAgoraLoadTester
            Dim s As New System.Xml.Serialization.XmlSerializer(GetType(csAgoraLoadTester))
            Dim fs As New System.IO.FileStream(_FileName, System.IO.FileMode.Open)
            Try
                Dim reader As New System.Xml.XmlTextReader(fs)
                ' DTD processing is prohibited on the reader, so a file with a document type
                ' declaration fails to load with an exception.
                reader.DtdProcessing = System.Xml.DtdProcessing.Prohibit

                LoadTester = CType(s.Deserialize(reader), csAgoraLoadTester)
            Finally
                ' The file is closed even when deserializing throws.
                fs.Close()
            End Try

            TxUserCode.Text = LoadTester.UserName
            TxUserPassword.Text = LoadTester.Password
            TxDelay.Text = LoadTester.QueryDelay.ToString
            txPageDelay.Text = LoadTester.PageDelay.ToString
            txPageDelayIfNotReady.Text = CStr(LoadTester.PageDelayIfNotReady)
            CkLogonMode.Checked = LoadTester.LogonLogoffForEachQuery
            CkSessionMode.Checked = LoadTester.CreateNewSessionForEachQuery
            ckShowProgressBar.Checked = LoadTester.ShowProgressBar
            CkMinimizeThreadWindows.Checked = LoadTester.MinimizeWindows
            txThreadCount.Text = LoadTester.ThreadCount.ToString

            TxQuery1.Text = LoadTester.QueryItem(0).Text
            ' Setting the enabled boxes fires their handlers, so the tab captions follow the
            ' loaded state.
            ckQueryEnabled1.Checked = LoadTester.QueryItem(0).Enabled
            TxQuery2.Text = LoadTester.QueryItem(1).Text
            ckQueryEnabled2.Checked = LoadTester.QueryItem(1).Enabled
            TxQuery3.Text = LoadTester.QueryItem(2).Text
            ckQueryEnabled3.Checked = LoadTester.QueryItem(2).Enabled
            TxQuery4.Text = LoadTester.QueryItem(3).Text
            ckQueryEnabled4.Checked = LoadTester.QueryItem(3).Enabled
            TxQuery5.Text = LoadTester.QueryItem(4).Text
            ckQueryEnabled5.Checked = LoadTester.QueryItem(4).Enabled
            TxQuery6.Text = LoadTester.QueryItem(5).Text
            ckQueryEnabled6.Checked = LoadTester.QueryItem(5).Enabled
            TxQuery7.Text = LoadTester.QueryItem(6).Text
            ckQueryEnabled7.Checked = LoadTester.QueryItem(6).Enabled
            TxQuery8.Text = LoadTester.QueryItem(7).Text
            ckQueryEnabled8.Checked = LoadTester.QueryItem(7).Enabled

            TxParm1.Text = LoadTester.ParmItem(0).Value
            txParm2.Text = LoadTester.ParmItem(1).Value
            txParm3.Text = LoadTester.ParmItem(2).Value
            TxParm4.Text = LoadTester.ParmItem(3).Value
            TxParm5.Text = LoadTester.ParmItem(4).Value

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Removes the counter category. Failures, such as a missing category, are ignored, and the
    ''' next thread start creates the category again.
    ''' </summary>
    Private Sub cmDeleteCounters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDeleteCounters.Click
        Try
            PerformanceCounterCategory.Delete(_PERFORMANCE_CAT)
        Catch
        End Try

    End Sub

End Class
