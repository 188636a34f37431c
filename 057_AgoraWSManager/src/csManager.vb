''' <summary>
''' Keeps a pool of engine worker objects that many web-service client sessions share, plus the
''' per-session state and statistics behind them. A client session is opened by SessionStart, which
''' also expires idle sessions and may pre-start a spare worker. Each request then borrows a free
''' worker through SessionWorkerAllocate and hands it back with SessionWorkerRelease. UserLogon and
''' UserLogoff bind a database user to a session, and SessionTerminate logs that user off and
''' removes the session. Allocation, release and session start all run under the session-list lock,
''' and WorkerStart also holds its own start lock. Reset writes outstanding logon database keys to
''' an XML file in the temp folder, logs every user off, closes all workers and replaces the lists;
''' the next UserLogon reads that file back and deletes the keys.
''' </summary>
Public Class csManager
    ''' <summary>
    ''' Collection of client sessions, addressed by 1-based index or by session id through GetIndex;
    ''' Reset replaces it with a new instance, so any reference taken from it earlier stops
    ''' reflecting the manager.
    ''' </summary>
    Public Session As New csSessionList
    ''' <summary>
    ''' Pool of engine workers, 1-based; a slot may hold Nothing after WorkerClose and is then
    ''' reused by WorkerStart.
    ''' </summary>
    Public Worker As New csWorkerList
    ''' <summary>
    ''' Logon database keys whose logoff failed or was still open at reset; Reset serializes it to
    ''' the temp XML file that UserCleanInsuranceFile replays.
    ''' </summary>
    Public LogoffInsurance As New csLogoffInsuranceList
    ''' <summary>
    ''' Set once the insurance file has been processed, so that only the first UserLogon after start
    ''' or after Reset does that work; Reset clears it again.
    ''' </summary>
    Private _CheckforLogoffInsuranceFileDone As Boolean
    ''' <summary>
    ''' Reentrancy guard checked by SessionStart, SessionWorkerAllocate, SessionWorkerRelease,
    ''' UserLogon, UserLogoff and SessionTerminate; Reset's own calls get past it by passing
    ''' ResetMode True.
    ''' </summary>
    Private _ResetInProgress As Boolean
    ''' <summary>
    ''' Empty until VersionBuild or VersionFentenoBase first succeeds; both of these methods fill
    ''' both fields together.
    ''' </summary>
    Private _VersionBuild As String = ""
    Private _VersionFentenoBase As String = ""
    ''' <summary>
    ''' Filled by the first successful UserLogon, which primes its worker with it; every later logon
    ''' primes its own worker from this cached list.
    ''' </summary>
    Private _ProductListCached As Agora.Engine.csDtoProductList = Nothing

    ''' <summary>
    ''' Outcome of starting a session or allocating a worker. The members without an explicit value
    ''' count up from OK = 0, so ERROR_CREATING_WORKER_OBJECT is 9 and ERROR_OTHER is set apart at
    ''' 99.
    ''' </summary>
    Public Enum LS_SESSION_START
        OK
        INVALID_SESSION_COOKIE_ID
        INVALID_SESSION_ID_ALREADY_IN_USE
        ERROR_START
        ERROR_CONNECTION_FAILED
        ERROR_PERMISSIONS
        ERROR_RUNTIME
        ERROR_INSTALL_REQUIRED
        ERROR_SERVER_LIMIT_REACHED
        ERROR_CREATING_WORKER_OBJECT
        ERROR_OTHER = 99
    End Enum

    ''' <summary>
    ''' Outcome of SessionTerminate. During a reset, and for an unknown id, it reports
    ''' SESSION_ID_WAS_NOT_ACTIVE.
    ''' </summary>
    Public Enum LS_SESSION_TERMINATE
        OK
        SESSION_ID_IS_INVALID
        SESSION_ID_WAS_NOT_ACTIVE
        ERROR_OTHER = 9
    End Enum

    ''' <summary>
    ''' Job kind passed to SessionWorkerAllocate. Only IS_QUERY_PAGING changes the choice of worker
    ''' here, by letting a query-paging worker be picked; light and heavy jobs are handled the same
    ''' way.
    ''' </summary>
    Public Enum LS_JOB_CAT
        IS_LIGHT = 1
        IS_HEAVY = 2
        IS_QUERY_PAGING = 3
    End Enum

    ''' <summary>
    ''' How SessionStart gets the id: ASSIGN_ID builds one and writes it back through pSessionID,
    ''' and USE_COOKIE takes the caller's non-blank value.
    ''' </summary>
    Public Enum LS_SESSION_CONTROL
        USE_COOKIE = 1
        ASSIGN_ID = 2
    End Enum

    ''' <summary>
    ''' Public entry to a full restart. A nested or concurrent call made while the flag is set
    ''' returns at once. The flag is cleared after _Reset even when _Reset throws, so the manager
    ''' never stays locked out.
    ''' </summary>
    Public Sub Reset()
        Try
            If _ResetInProgress Then Exit Sub
            _ResetInProgress = True
            _Reset()
        Catch ex As Exception
        End Try
        _ResetInProgress = False
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: save the insurance keys, open a private session and allocate a
    ''' worker, log off every logged-on session, close all workers, then replace the three lists. A
    ''' failure in one stage jumps to ExitPath or is swallowed, so the closing and replacing stages
    ''' always run.
    ''' </summary>
    Private Sub _Reset()
        Dim xLogon As LS_SESSION_START
        Dim xSessionID As String = ""
        Dim xWorker As Integer
        Dim xLS As LS_SESSION_START
        Dim xUserCode As String
        Dim iCnt As Integer
        Dim oFs As IO.StreamWriter
        Dim xPath As String
        Dim xSerializer As System.Xml.Serialization.XmlSerializer
        Dim oErr As Exception
        Dim xStateIndex As Integer
        Dim xWorkerBalance As Integer


        Try
            'Save LogoffInsurance key under temp directory and file name:= "SQS-WS-Logoff.xml".
            '---------------------------------------------------------------------------------
            Try
                ' Keys of every session that has one are added whether or not its logoff below
                ' succeeds, so the file also covers logoffs that fail half-way.
                For iCnt = 1 To Me.Session.Count
                    If Me.Session.Item(iCnt).LogonDatabaseKey <> "" Then
                        Me.LogoffInsurance.Add(Me.Session.Item(iCnt).LogonDatabaseKey)
                    End If
                Next

                ' StreamWriter creates or overwrites this file, so only the latest reset's keys
                ' are kept; any write error is swallowed and the reset carries on without a file.
                xPath = IO.Path.GetTempPath & "\" & "SQS-WS-Logoff.xml"
                oFs = New IO.StreamWriter(xPath)
                xSerializer = New System.Xml.Serialization.XmlSerializer(Me.LogoffInsurance.GetType)
                xSerializer.Serialize(oFs, Me.LogoffInsurance)
                oFs.Close()
            Catch oErr
            End Try

            'Logoff all active users
            '-----------------------
            xLogon = Me.SessionStart("DEV-KEY-PLACEHOLDER", "Reset", LS_SESSION_CONTROL.ASSIGN_ID, xSessionID, "", True)
            ' The ResetMode argument lets this session start while _ResetInProgress is True. If it
            ' fails, no logoff is attempted and control goes straight to closing the workers.
            If xLogon <> LS_SESSION_START.OK Then GoTo ExitPath
            xStateIndex = Me.Session.GetIndex(xSessionID)

            SyncLock Me.Session.ThreadLockObject
                ' The session lock is taken here and also inside SessionWorkerAllocate. Monitor
                ' locks are reentrant for the same thread, so the nested SyncLock does not block.
                xLS = Me.SessionWorkerAllocate(xStateIndex, "Reset", LS_JOB_CAT.IS_HEAVY, xWorker, "", True)
                If xLS <> LS_SESSION_START.OK Then GoTo ExitPath
                ' A result of -1 falls back to worker 1, so the logoff loop still has an engine to
                ' call through.
                If xWorker = -1 Then xWorker = 1

                'Logoff all active users
                '-----------------------
                Me.Worker.Item(xWorker).oAgora.Engine.Debug.Log("Agora.WS.Reset", "Reseting Agora.WS", Agora.Engine.csEngineBaseGlobals.LS_LOG_CATEGORY.IS_DEBUG)
                For iCnt = 1 To Me.Session.Count
                    If Me.Session.Item(iCnt).Active Then
                        If Me.Session.Item(iCnt).UserLoggedOn Then
                            Try
                                xUserCode = Me.Session.Item(iCnt).UserCode
                                ' The one allocated engine is pointed at each session's id before
                                ' its logoff, so that engine acts for that session.
                                Me.Worker.Item(xWorker).oAgora.Engine.System.SessionId = Me.Session.Item(iCnt).SessionID
                                ' Each logoff has its own Try, so one failing session does not
                                ' stop the rest. ResetMode True gets past UserLogoff's reset
                                ' guard, and a failed logoff adds that key to the insurance list
                                ' already saved.
                                Me.UserLogoff(xWorker, iCnt, xUserCode, "", "", True)
                            Catch
                            End Try
                        End If
                    End If
                Next
            End SyncLock
        Catch
        End Try
' Reached normally, by GoTo on a failed start or allocation, or after a swallowed exception; every
' path ends in the same shutdown.
ExitPath:
        Try
            SyncLock Me.Session.ThreadLockObject
                ' WorkerClose shuts down each slot and sets it to Nothing. An exception from one
                ' slot is swallowed inside WorkerClose.
                For xWorkerBalance = 1 To Me.Worker.Count
                    Me.WorkerClose(xWorkerBalance)
                Next
            End SyncLock
        Catch
        End Try
        ' Fresh lists drop all sessions, workers and insurance keys, including the private session
        ' opened above, which SessionTerminate would have refused to remove while the reset flag
        ' is set.
        Try
            Me.Session = New csSessionList
            Me.Worker = New csWorkerList
            Me.LogoffInsurance = New csLogoffInsuranceList
        Catch
        End Try
        ' Cleared so the next UserLogon reads back and deletes the keys saved at the start of this
        ' reset.
        _CheckforLogoffInsuranceFileDone = False
    End Sub
    ''' <summary>
    ''' Builds an admin snapshot in independent sections, each in its own Try, so a failure leaves
    ''' that part at defaults and the rest still filled. Only the product section needs an engine;
    ''' it opens and later terminates a short private session to borrow a worker.
    ''' </summary>
    Public Function AdminSessionReportGet() As csDtoAdminReportList
        Dim xRtn As New csDtoAdminReportList
        Dim xSessionWork As csDtoAdminReportActiveSessionItem
        Dim xWorker As csDtoAdminReportWorkerItem
        Dim xProduct As csDtoAdminReportProductItem
        Dim xLogon As LS_SESSION_START
        Dim xSessionID As String
        Dim iCnt As Integer
        Dim iCnt2 As Integer
        Dim iWorker As Integer
        Dim xLS As LS_SESSION_START
        Dim xStateIndex As Integer
        Dim oErr As Exception


        ' Reading VersionBuild can create an engine instance the first time, since the version is
        ' read lazily.
        Try
            xRtn.VersionBuild = Me.VersionBuild
            xRtn.VersionFentenoBase = Me.VersionFentenoBase
        Catch
        End Try
        Try
            xRtn.StartedAt = Me.Session.StartedAt
        Catch
        End Try
        ' MostSoFar takes Session.Count, which includes inactive entries still in the list, while
        ' Active.Count below counts only active ones.
        Try
            xRtn.Sessions.Terminated.SessionsAccessSeconds = Me.Session.Terminated.SessionsAccessSeconds
            xRtn.Sessions.Terminated.SessionsCount = Me.Session.Terminated.SessionsCount
            xRtn.Sessions.MostSoFar = Me.Session.Count
            xRtn.Sessions.DefaultTimeOutMinutes = Me.Session.Control.SessionTimeOutInMinutes
            xRtn.Sessions.Active.Count = 0
        Catch
        End Try

        'Active Sessions
        '---------------
        Try
            ' Only active sessions are copied. Elapsed times are measured against Now when the
            ' report is built; for example, a StartTime of 90 seconds ago gives
            ' ElapsedSecSinceStart = 90.
            For iCnt = 1 To Me.Session.Count
                If Me.Session.Item(iCnt).Active Then
                    With xRtn.Sessions.Active
                        .Count = .Count + 1
                        xSessionWork = xRtn.Sessions.Active.Add
                        With xSessionWork
                            .SessionID = Me.Session.Item(iCnt).SessionID
                            .ClientReference = Me.Session.Item(iCnt).ClientReference
                            .UserCode = Me.Session.Item(iCnt).UserCode
                            .ProfileCode = Me.Session.Item(iCnt).UserProfileCode
                            .Language = Me.Session.Item(iCnt).Language
                            .LogonDone = Me.Session.Item(iCnt).UserLoggedOn
                            .LogonKilled = Me.Session.Item(iCnt).UserKilled
                            .LogonKilledAt = Me.Session.Item(iCnt).UserKilledDetectedAt
                            .Access.StartTime = Me.Session.Item(iCnt).Access.StartTime
                            .Access.LastTime = Me.Session.Item(iCnt).Access.LastTime
                            .Access.LastTimer = Me.Session.Item(iCnt).Access.LastTimer
                            .Access.LastProcName = Me.Session.Item(iCnt).Access.LastProcName
                            .Access.Count = Me.Session.Item(iCnt).Access.Count
                            .Access.TotalSeconds = Me.Session.Item(iCnt).Access.TotalSeconds
                            .WorkerInUseIndex = Me.Session.Item(iCnt).WorkerInUseIndex
                            .Access.DataFieldCount = Me.Session.Item(iCnt).Access.DataFieldCount
                            .Access.TransactionCount = Me.Session.Item(iCnt).Access.TransactionCount
                            .Access.TimeoutMinutes = Me.Session.Item(iCnt).Access.TimeoutMinutes
                            .Access.ElapsedSecSinceStart = DateDiff(DateInterval.Second, .Access.StartTime, Now)
                            .Access.ElapsedSecLastAccess = DateDiff(DateInterval.Second, .Access.LastTime, Now)
                            ' Walks the report item's own Queries array and reads the session slot
                            ' with the same index, so both arrays must be at least that long;
                            ' SessionStart creates session slots 0 to 6.
                            For iCnt2 = 0 To UBound(.Access.Queries)
                                .Access.Queries(iCnt2) = New csDtoAdminReportSessionQueriesStats
                                .Access.Queries(iCnt2).LastTime = Me.Session.Item(iCnt).Access.Queries(iCnt2).LastTime
                                .Access.Queries(iCnt2).Seconds = Me.Session.Item(iCnt).Access.Queries(iCnt2).Seconds
                                .Access.Queries(iCnt2).TransactionCount = Me.Session.Item(iCnt).Access.Queries(iCnt2).TransactionCount
                                .Access.Queries(iCnt2).DataFieldCount = Me.Session.Item(iCnt).Access.Queries(iCnt2).DataFieldCount
                                .Access.Queries(iCnt2).Count = Me.Session.Item(iCnt).Access.Queries(iCnt2).Count
                            Next
                        End With
                    End With
                End If
            Next
        Catch
        End Try

        ' A missing worker list or item array reports zero workers and skips the per-worker loop;
        ' the limits below are still filled.
        Try
            If Me.Worker Is Nothing Then
                xRtn.Worker.Count = 0
            ElseIf Me.Worker.Item Is Nothing Then
                xRtn.Worker.Count = 0
            Else
                xRtn.Worker.Count = Me.Worker.Count
                For iCnt = 1 To Me.Worker.Count
                    xWorker = xRtn.Worker.Add
                    With xWorker
                        .ID = iCnt
                        .BlobDir = ""
                        .Status = Me.Worker.Item(iCnt).Status
                        .StartStatus = Me.Worker.Item(iCnt).StartStatus
                        .ConnectionFailure = Me.Worker.Item(iCnt).ConnectionFailure
                        .QueryPagingActive = Me.Worker.Item(iCnt).QueryPagingActive
                    End With
                Next
            End If
            xRtn.Worker.LimitMax = Me.Session.Control.WorkersLimitMax
            xRtn.Worker.LimitBalance = Me.Session.Control.WorkersLimitBalance
        Catch
        End Try
        'Products


        xSessionID = ""
        ' Opens a private session just to borrow a worker. If the start or allocation fails, or
        ' returns -1, Exit Try skips the products and Finally still cleans up.
        Try
            xLogon = Me.SessionStart("DEV-KEY-PLACEHOLDER", "AdminSessionReportGet", LS_SESSION_CONTROL.ASSIGN_ID, xSessionID, "")
            If xLogon <> LS_SESSION_START.OK Then Exit Try

            xStateIndex = Me.Session.GetIndex(xSessionID)
            xLS = Me.SessionWorkerAllocate(xStateIndex, "AdminSessionReportGet", LS_JOB_CAT.IS_LIGHT, iWorker, "")
            If xLS <> LS_SESSION_START.OK Then Exit Try
            If iWorker = -1 Then Exit Try

            ' A worker whose database connection has failed is not queried, and the product list
            ' stays empty.
            If Me.Worker.Item(iWorker).ConnectionFailure Then Exit Try
            With Me.Worker.Item(iWorker).oAgora.Alchemy.Product
                ' Products are listed only when Find returns False; a True result leaves Products
                ' empty. The loop then reads the product cursor until Eof.
                If .Find("<ALL>") = True Then Exit Try
                With Me.Worker.Item(iWorker).oAgora.Alchemy.Product
                    While .Eof = False
                        xProduct = xRtn.Products.Add
                        xProduct.Code = .Code
                        xProduct.Description = .Description
                        xProduct.Version = .Version
                        xProduct.BuildDate = .CompileDateStamp
                        xProduct.Engine = .ConnectionEngine
                        xProduct.IsTerminated = .IsTerminated
                        .MoveNext()
                    End While
                End With
            End With
        Catch oErr

        Finally
            Try
                ' KeepStatus False keeps this internal session out of the terminated-session
                ' counters shown in the report.
                If xSessionID <> "" Then Call Me.SessionTerminate(xSessionID, False)
            Catch
            End Try
        End Try
        ' The report is returned even when sections failed, holding whatever data was gathered.
        Return xRtn
    End Function
    ''' <summary>
    ''' Applies new worker limits and session timeout. Each value is range-checked, and an invalid
    ''' value is ignored or corrected rather than stopping the rest. The result is False when any
    ''' value was rejected or corrected, True only when all were taken as given.
    ''' </summary>
    Public Function AdminTuneSet(ByVal Password As String, ByRef pSessionControl As csSessionControl) As Boolean
        Dim xRtn As Boolean

        xRtn = True

        Try
            ' Only 1 to 9999 is accepted; otherwise the current maximum is kept and the result is
            ' False.
            Select Case pSessionControl.WorkersLimitMax
                Case 1 To 9999 : Me.Session.Control.WorkersLimitMax = pSessionControl.WorkersLimitMax
                Case Else : xRtn = False
            End Select
            ' Guards against a stored maximum of zero or less by falling back to the class
            ' default.
            If Me.Session.Control.WorkersLimitMax <= 0 Then
                Me.Session.Control.WorkersLimitMax = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_MAX
                xRtn = False
            End If

            ' Balance uses the same 1 to 9999 range. The inner check is a second guard for a
            ' stored value of zero or less.
            Select Case pSessionControl.WorkersLimitBalance
                Case 1 To 9999
                    Me.Session.Control.WorkersLimitBalance = pSessionControl.WorkersLimitBalance
                    If Me.Session.Control.WorkersLimitBalance <= 0 Then
                        Me.Session.Control.WorkersLimitBalance = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_BALANCE
                        xRtn = False
                    End If
                Case Else
                    xRtn = False
            End Select
            ' Balance may not exceed the maximum. For example, Max 10 with Balance 20 stores
            ' Balance 10 and returns False.
            If Me.Session.Control.WorkersLimitBalance > Me.Session.Control.WorkersLimitMax Then
                Me.Session.Control.WorkersLimitBalance = Me.Session.Control.WorkersLimitMax
                xRtn = False
            End If
            ' A timeout of zero or less leaves the current value unchanged and does not make the
            ' result False; only a stored non-positive timeout is reset to the default.
            If pSessionControl.SessionTimeOutInMinutes > 0 Then Me.Session.Control.SessionTimeOutInMinutes = pSessionControl.SessionTimeOutInMinutes
            If Me.Session.Control.SessionTimeOutInMinutes <= 0 Then
                Me.Session.Control.SessionTimeOutInMinutes = csSessionControl.LS_SESSION_TIMEOUT_MINUTES
            End If
            ' SettingsSet is called after every field has been validated, so it sees only
            ' corrected values.
            Me.Session.Control.SettingsSet()

            Return xRtn
        Catch ex As Exception
            xRtn = False
        End Try
        Return xRtn
    End Function

    ''' <summary>
    ''' Returns the limit in force after any AdminTuneSet correction.
    ''' </summary>
    Public Function AdminWorkerLimitMaxGet() As Integer
        Return Me.Session.Control.WorkersLimitMax
    End Function

    Public Function AdminWorkerLimitBalanceGet() As Integer
        Return Me.Session.Control.WorkersLimitBalance
    End Function
    ''' <summary>
    ''' Builds a throwaway engine on first use and reads both version strings from it, so a later
    ''' VersionFentenoBase call is served from cache. An exception returns "??" without caching, so
    ''' the next call tries again.
    ''' </summary>
    Public Function VersionBuild() As String
        Try
            If Me._VersionBuild = "" Then
                Dim oAgora As Agora.Engine.csAgora
                oAgora = New Agora.Engine.csAgora
                oAgora.Engine.System.ReadClientRegister()
                Me._VersionBuild = oAgora.Engine.System.EngineVersion
                Me._VersionFentenoBase = oAgora.Engine.System.Version
                Return Me._VersionBuild
            Else
                Return Me._VersionBuild
            End If
        Catch ex As Exception
            Return "??"
        End Try
    End Function
    ''' <summary>
    ''' Mirrors VersionBuild and fills the same two cached fields; whichever is called first pays
    ''' for creating the engine.
    ''' </summary>
    Public Function VersionFentenoBase() As String
        Try
            If Me._VersionFentenoBase = "" Then
                Dim oAgora As Agora.Engine.csAgora
                oAgora = New Agora.Engine.csAgora
                oAgora.Engine.System.ReadClientRegister()
                Me._VersionBuild = oAgora.Engine.System.EngineVersion
                Me._VersionFentenoBase = oAgora.Engine.System.Version
                Return Me._VersionFentenoBase
            Else
                Return Me._VersionFentenoBase
            End If
        Catch ex As Exception
            Return "??"
        End Try
    End Function

    ''' <summary>
    ''' Indexes outside 1 to Worker.Count are silently ignored. The slot is set to Nothing even if
    ''' shutdown throws, so WorkerStart can later fill it with a fresh item.
    ''' </summary>
    Public Sub WorkerClose(ByRef WorkerIndex As Integer)
        Select Case WorkerIndex
            Case 1 To Me.Worker.Count
                Try
                    Me.Worker.Item(WorkerIndex).SystemShutdown()
                Catch oErr As Exception
                End Try
                Me.Worker.Item(WorkerIndex) = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Starts an engine in a free, closed or new worker slot, or decides no start is needed. With
    ''' UseWorkerIndex True the session keeps the slot it got; with False the worker is only
    ''' pre-started as spare capacity and the session is left unallocated. Any failure unallocates
    ''' the session and returns a code, with detail appended to ErrorMessage.
    ''' </summary>
    Public Function WorkerStart( _
        ByRef xSessionItem As csSessionItem, _
        ByVal UseWorkerIndex As Boolean, _
        ByRef ErrorMessage As String, _
        Optional ByVal RestartWithWorkerIndex As Integer = -1) As LS_SESSION_START

        Dim xWorkerIndex As Integer = -1
        Dim iCnt As Integer
        Dim xCnt As Integer
        ErrorMessage = ""

        ' A separate lock means only one worker start runs at a time, even when callers already
        ' hold the session lock.
        SyncLock Me.Worker.ThreadLockWorkerStartObject
            Try
                ' Three paths: a restart index goes straight to SystemStart on that slot;
                ' UseWorkerIndex True skips the spare-capacity check; otherwise a pre-start is
                ' skipped when enough idle workers already exist.
                If RestartWithWorkerIndex >= 0 Then
                    'Restart workder after session crash.
                    '-----------------------------------
                    xWorkerIndex = RestartWithWorkerIndex
                    If Me.Worker.Item(xWorkerIndex) Is Nothing Then Me.Worker.Item(xWorkerIndex) = New csWorkerItem
                    GoTo Case7
                ElseIf UseWorkerIndex = True Then
                ElseIf Me.Worker.Count >= Me.Session.Control.WorkersLimitBalance Or Me.Worker.Count <= 2 And Me.Session.Control.WorkersLimitBalance >= 2 Then
                    ' The test reads as Count >= Balance Or (Count <= 2 And Balance >= 2), since
                    ' And binds tighter than Or. For example, with 5 workers and Balance 4, if 3
                    ' sessions hold workers then 3 <= 5 - 2, so at least two workers are idle and
                    ' OK returns without starting another.
                    xCnt = 0
                    For iCnt = 1 To Me.Session.Count
                        If Me.Session.Item(iCnt).WorkerInUseIndex <> csSessionItem.LS_SESSION_WORKER_UNALLOCATED Then xCnt = xCnt + 1
                    Next
                    If xCnt <= Me.Worker.Count - 2 Then
                        WorkerStart = LS_SESSION_START.OK
                        Exit Function
                    End If

                End If
                ' At the maximum, a caller that needs a worker gets ERROR_SERVER_LIMIT_REACHED. A
                ' pre-start just returns OK, since no spare is required.
                If Me.Worker.Count >= Me.Session.Control.WorkersLimitMax Then
                    If UseWorkerIndex Then
                        ErrorMessage = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                            "Web Service has reached limit on worker threads. Max=" & Me.Session.Control.WorkersLimitMax
                        WorkerStart = LS_SESSION_START.ERROR_SERVER_LIMIT_REACHED
                        Exit Function
                    Else
                        WorkerStart = LS_SESSION_START.OK
                        Exit Function
                    End If
                End If

                ' Takes the first empty slot or the first closed worker. A broken worker met
                ' before any such slot ends the call with ERROR_CONNECTION_FAILED.
                For iCnt = 1 To Me.Worker.Count
                    If Me.Worker.Item Is Nothing = True Then Continue For

                    If Me.Worker.Item(iCnt) Is Nothing = True Then
                        xWorkerIndex = iCnt
                        Exit For
                    Else
                        Select Case Me.Worker.Item(iCnt).Status
                            Case csWorkerItem.LS_WORKDER_STATUS.IS_BROKEN
                                WorkerStart = LS_SESSION_START.ERROR_CONNECTION_FAILED
                                Exit Function
                            Case csWorkerItem.LS_WORKDER_STATUS.IS_CLOSED
                                xWorkerIndex = iCnt
                                Exit For
                        End Select
                    End If
                Next
                Try
                    ' With no reusable slot, a new worker is appended. An Add that throws or
                    ' returns -1 is reported as ERROR_CREATING_WORKER_OBJECT.
                    If xWorkerIndex = -1 Then
                        Try
                            xWorkerIndex = Me.Worker.Add
                        Catch ex As Exception
                            ErrorMessage = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                                "Alchemy Web Service failed to create a new worker object in WorkerIndex = Worker.Add()" & ControlChars.Lf & _
                                "Worker.Count=" & Me.Worker.Count & ControlChars.Lf & _
                                ex.Message
                            WorkerStart = LS_SESSION_START.ERROR_CREATING_WORKER_OBJECT
                            Exit Function
                        End Try
                        If xWorkerIndex = -1 Then
                            ErrorMessage = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                                "Alchemy Web Service failed to create a new worker object" & ControlChars.Lf & _
                                "Worker.Count=" & Me.Worker.Count
                            WorkerStart = LS_SESSION_START.ERROR_CREATING_WORKER_OBJECT
                            Exit Function
                        End If

                        ' The session is tied to the slot before the engine starts, so SystemStart
                        ' runs with the session's DevKey and index; failure branches below undo
                        ' this.
                        xSessionItem.WorkerInUseIndex = xWorkerIndex
                    Else
                        ' A closed slot keeps its item, and an empty one gets a new item, so
                        ' SystemStart always has an object to call.
                        xSessionItem.WorkerInUseIndex = xWorkerIndex
                        If Me.Worker.Item(xWorkerIndex) Is Nothing Then
                            Me.Worker.Item(xWorkerIndex) = New csWorkerItem
                        End If
                    End If
                Catch ex As Exception
                    ErrorMessage = ErrorMessage & ControlChars.Lf & Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                        "Runtime exception in start worker thread " & ex.Message
                    xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                    WorkerStart = LS_SESSION_START.ERROR_RUNTIME
                    Exit Function
                End Try
            Catch ex As Exception
                ErrorMessage = ErrorMessage & ControlChars.Lf & Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                    "(1)Runtime exception Error:= " & ex.Message
                xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                WorkerStart = LS_SESSION_START.ERROR_RUNTIME
                Exit Function
            End Try

' Label shared by the restart path and the normal path. The bounds check protects the Item access
' below, since a restart index is taken from the caller unchecked.
Case7:
            Try
                If xWorkerIndex > Me.Worker.Count Or xWorkerIndex < 0 Then
                    ErrorMessage = ErrorMessage & ControlChars.Lf & Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                        "Alchemy Web Service(2), invalid WorkerIndex " & xWorkerIndex
                    xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                    WorkerStart = LS_SESSION_START.ERROR_RUNTIME
                    Exit Function
                End If
                ' The engine start code is mapped one-to-one onto LS_SESSION_START. Every result
                ' except IS_OK unallocates the session and appends the name of the mapped code to
                ' ErrorMessage.
                Select Case Me.Worker.Item(xWorkerIndex).SystemStart(xSessionItem.DevKey, Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES, xWorkerIndex, ErrorMessage)
                    Case Agora.Engine.csEngineConstants.LS_START.IS_OK
                        ' For a pre-start the session drops the index again, so the warmed worker
                        ' stays free for the next SessionWorkerAllocate.
                        If UseWorkerIndex = False Then xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        WorkerStart = LS_SESSION_START.OK
                    Case Agora.Engine.csEngineConstants.LS_START.IS_CONNECTION_ERROR
                        xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        ErrorMessage = ErrorMessage & ControlChars.Lf & ControlChars.Lf & "LS_SESSION_START.ERROR_CONNECTION_FAILED"
                        WorkerStart = LS_SESSION_START.ERROR_CONNECTION_FAILED
                    Case Agora.Engine.csEngineConstants.LS_START.IS_RUNTIME_ERROR
                        xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        ErrorMessage = ErrorMessage & ControlChars.Lf & ControlChars.Lf & "LS_SESSION_START.ERROR_RUNTIME"
                        WorkerStart = LS_SESSION_START.ERROR_RUNTIME
                    Case Agora.Engine.csEngineConstants.LS_START.IS_PERMISSIONS_PROBLEM
                        xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        ErrorMessage = ErrorMessage & ControlChars.Lf & ControlChars.Lf & "LS_SESSION_START.ERROR_PERMISSIONS"
                        WorkerStart = LS_SESSION_START.ERROR_PERMISSIONS
                    Case Agora.Engine.csEngineConstants.LS_START.IS_INSTALL_REQUIRED
                        xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        ErrorMessage = ErrorMessage & ControlChars.Lf & ControlChars.Lf & "LS_SESSION_START.ERROR_INSTALL_REQUIRED"
                        WorkerStart = LS_SESSION_START.ERROR_INSTALL_REQUIRED
                    Case Agora.Engine.csEngineConstants.LS_START.IS_OTHER_ERROR
                        xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        ErrorMessage = ErrorMessage & ControlChars.Lf & ControlChars.Lf & "LS_SESSION_START.ERROR_START"
                        WorkerStart = LS_SESSION_START.ERROR_START
                    Case Else
                        xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        ErrorMessage = ErrorMessage & ControlChars.Lf & ControlChars.Lf & "LS_SESSION_START.ERROR_OTHER"
                        WorkerStart = LS_SESSION_START.ERROR_OTHER
                End Select
            Catch ex As Exception
                ErrorMessage = ErrorMessage & ControlChars.Lf & ControlChars.Lf & Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                    "Alchemy Web Service(9), Runtime exception when starting worker thread. Error:= " & ex.Message
                xSessionItem.WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                WorkerStart = LS_SESSION_START.ERROR_RUNTIME
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Opens a client session. Runs under the session lock: expire idle sessions, pick or check the
    ''' id, reject duplicates, add and initialize the item, then maybe pre-start a worker. On a
    ''' failed start with any broken worker the whole manager is reset. On an exception pSessionID
    ''' is cleared and ERROR_OTHER returned.
    ''' </summary>
    Public Function SessionStart( _
        ByVal DevKey As String, _
        ByVal ClientReference As String, _
        ByVal SessionControl As LS_SESSION_CONTROL, _
        ByRef pSessionID As String, _
        ByRef ErrorMessage As String, _
        Optional ByVal ResetMode As Boolean = False) As LS_SESSION_START
        '*****************************************
        'Start Alchemy web service session.
        '*****************************************
        Dim xSessionItem As csSessionItem
        Dim xSessionID As String
        Dim iCnt As Integer
        Dim iCnt2 As Integer
        Dim xFailure As Boolean
        ' A blank DevKey is replaced with the default key before it is stored on the session, so
        ' the worker start below always gets a key.
        Dim xDevKey As String = DevKey
        Dim xRtn As LS_SESSION_START

        ErrorMessage = ""

        ' Refused during a reset unless the reset itself is calling; the session lock is not taken
        ' for this check.
        If _ResetInProgress = True And ResetMode = False Then
            ErrorMessage = "Can not start session as web service is currenty being restarted"
            Return LS_SESSION_START.ERROR_START
        End If
        Try
            SyncLock Me.Session.ThreadLockObject
                For iCnt = 1 To Me.Session.Count
                    If Me.Session.Item(iCnt).Active Then
                        ' Idle time is measured in whole minutes against the manager-wide timeout,
                        ' not the per-session Access.TimeoutMinutes. For example, with a timeout
                        ' of 20, a session last used 21 minutes ago is terminated, and its seconds
                        ' go into the terminated statistics.
                        If DateDiff(DateInterval.Minute, Me.Session.Item(iCnt).Access.LastTime, Now) > _
                                Me.Session.Control.SessionTimeOutInMinutes Then
                            xSessionID = Me.Session.Item(iCnt).SessionID
                            Me.SessionTerminate(xSessionID, True)
                        End If
                    End If
                Next

                'Create new session id cookie or use old if client supplied it
                Select Case SessionControl
                    Case Manager.csManager.LS_SESSION_CONTROL.ASSIGN_ID
                        'Assign unique session number to client
                        'using UniqueIdCounter that never should let two simultanious users 
                        'have the same session id. Each second UniqueIdCounter is reset to zero.
                        '----------------------------------------------------------------------
                        Me.Session.UniqueIdCounter = Me.Session.UniqueIdCounter + 1
                        ' The id is a 14-digit local timestamp, a colon and the counter, so two
                        ' starts within the same second still differ while the counter differs.
                        pSessionID = Format(Now, "yyyyMMddHHmmss") & ":" & CStr(Me.Session.UniqueIdCounter)
                    ' A caller-supplied id is used as given after a blank check; uniqueness is
                    ' checked against the live list just below.
                    Case csManager.LS_SESSION_CONTROL.USE_COOKIE
                        'Use session cookie id provited in pSessionID upon entry.
                        '--------------------------------------------------------
                        If Trim(pSessionID) = "" Then
                            ErrorMessage = _
                                Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                                "Session cookie id can not be blank!"
                            Return LS_SESSION_START.INVALID_SESSION_COOKIE_ID
                        End If
                End Select
                ' A duplicate id returns INVALID_SESSION_ID_ALREADY_IN_USE without changing the
                ' existing session.
                If xDevKey = "" Then xDevKey = "DEV-KEY-PLACEHOLDER"
                xSessionID = pSessionID

                'Create session cookie
                '---------------------
                If Me.SessionIdExists(pSessionID) = True Then
                    ErrorMessage = _
                        Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                        "Session id is already in use! " & pSessionID
                    Return LS_SESSION_START.INVALID_SESSION_ID_ALREADY_IN_USE
                End If
                xSessionItem = New csSessionItem(pSessionID)
                ' The item actually used is the one returned by Session.Add, so the session is
                ' registered in the list before it is initialized.
                xSessionItem = Me.Session.Add(pSessionID)

                With xSessionItem
                    .ClientReference = ClientReference
                    ' LastTime starts equal to StartTime, so the session's idle clock for the
                    ' expiry check starts now.
                    .Access.StartTime = Now
                    .Access.LastTime = .Access.StartTime
                    .Access.TimeoutMinutes = 0
                    .Access.LastProcName = "SessionStart"
                    .Access.Count = 1
                    .Access.TotalSeconds = 0
                    .DevKey = xDevKey
                    .UserCode = ""

                    ' Seven query-statistics slots, 0 to 6, indexed by query mode in
                    ' SessionStatsUpdate and copied into the admin report.
                    For iCnt2 = 0 To 6
                        .Access.Queries(iCnt2) = New csSessionQueriesStats
                    Next
                End With
                ' UseWorkerIndex False means this only warms up a spare worker; the new session
                ' leaves without holding a worker.
                xRtn = Me.WorkerStart(xSessionItem, False, ErrorMessage, -1)
            End SyncLock

            ' Outside a reset, a failed start triggers a full Reset only if some worker is broken;
            ' other failures are just returned.
            If xRtn <> LS_SESSION_START.OK AndAlso _ResetInProgress = False Then
                xFailure = False
                For iCnt = 1 To Me.Worker.Count
                    If Me.Worker.Item(iCnt).Status = csWorkerItem.LS_WORKDER_STATUS.IS_BROKEN Then
                        xFailure = True
                        Exit For
                    End If
                Next
                If xFailure = True Then Me.Reset()
            End If
            Return xRtn

        Catch ex As Exception
            ' The id is cleared so a caller does not go on using a session that may not have been
            ' created.
            pSessionID = ""
            ErrorMessage = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & " " & ex.Message
            Return LS_SESSION_START.ERROR_OTHER
        End Try
    End Function
    ''' <summary>
    ''' Reports whether the user on SessionIndex was cut off from the database side. The database is
    ''' polled only on change and at most once a minute, and the result is remembered per session.
    ''' Any exception returns False.
    ''' </summary>
    Public Function UserKilled( _
            ByVal WorkerIndex As Integer, _
            ByVal SessionIndex As Integer) As Boolean

        Dim xKilledSessionList() As Decimal
        Dim xUbound As Integer
        Dim xFound As Boolean
        Dim iCnt1 As Integer
        Dim iCnt2 As Integer
        Dim xDateTime As DateTime

        Try
            ' A session without a logged-on user can't be killed; a session already marked killed
            ' answers True without another check.
            If Me.Session.Item(SessionIndex).UserLoggedOn = False Then Return False

            If Me.Session.Item(SessionIndex).UserKilled = True Then Return True

            With Me.Session.Control
                ' The first call only records the database's last-change stamp as a baseline and
                ' answers False.
                If .UserKilledSystemDatabaseReadDone = False Then
                    .UserKilledSystemDatabaseReadDone = True
                    .UserKilledSystemDatabaseTimeStamp = Me.Worker.Item(WorkerIndex).oAgora.Engine.System.SerialUserClearLastChange()
                    .UserKilledLastCheckedTimeStamp = Now
                    Return False
                End If

                ' Checks at most once every 60 seconds; for example, a call 45 seconds after the
                ' last check returns False at once.
                If DateDiff(DateInterval.Second, .UserKilledLastCheckedTimeStamp, Now) <= 60 Then Return False
                .UserKilledLastCheckedTimeStamp = Now
                xDateTime = Me.Worker.Item(WorkerIndex).oAgora.Engine.System.SerialUserClearLastChange()
                ' An unchanged stamp means no sessions were cleared since the baseline, so nothing
                ' more is read.
                If .UserKilledSystemDatabaseTimeStamp = xDateTime Then Return False
            End With
            ' The list is pre-sized to one zero entry before the engine fills it and sets xUbound.
            ReDim xKilledSessionList(0)
            xKilledSessionList(0) = 0
            ' A True result from KilledSessionListGet ends the check with False.
            If Me.Worker.Item(WorkerIndex).oAgora.Engine.User.KilledSessionListGet(Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES, xKilledSessionList, xUbound) = True Then Return False
            ' Every active logged-on session with a non-zero LogonSessionId is checked, not just
            ' the one asked about; one missing from the returned list is marked killed with the
            ' detection time.
            For iCnt1 = 1 To Me.Session.Count
                If Me.Session.Item(iCnt1).Active = True Then
                    If Me.Session.Item(iCnt1).UserLoggedOn = True And Me.Session.Item(iCnt1).LogonSessionId <> 0 Then
                        If Me.Session.Item(iCnt1).UserKilled = False Then

                            xFound = False
                            For iCnt2 = 0 To xUbound
                                If Me.Session.Item(iCnt1).LogonSessionId = xKilledSessionList(iCnt2) Then
                                    xFound = True
                                    Exit For
                                End If
                            Next
                            If xFound = False Then
                                Me.Session.Item(iCnt1).UserKilled = True
                                Me.Session.Item(iCnt1).UserKilledDetectedAt = Now
                            End If
                        End If
                    End If
                End If
            Next
            Me.Session.Control.UserKilledLastCheckedTimeStamp = Now
            ' The flag stays set until UserLogoff or UserLogon clears it.
            Return Me.Session.Item(SessionIndex).UserKilled
        Catch oError As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Logs a user off through the given worker and clears the session's logon fields. A session
    ''' with no user and the same user code counts as already done. Whatever the engine returns, the
    ''' session ends up logged off locally.
    ''' </summary>
    Public Function UserLogoff(ByVal WorkerIndex As Integer, _
                ByVal SessionIndex As Integer, _
                ByVal UserCode As String, _
                ByRef Message As String, _
                ByRef DeveloperMessage As String, _
                Optional ByVal ResetMode As Boolean = False) As Boolean

        Dim bRtn As Boolean


        Try
            ' Only Reset may log users off during a restart, and it passes ResetMode True.
            If _ResetInProgress = True And ResetMode = False Then
                Message = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                    "Can not start logoff user because web service is currenty being restarted"
                DeveloperMessage = Message
                Return False
            End If

            If Me.Session.Item(SessionIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED Then
            End If
            ' Repeating a logoff for the same code succeeds, which makes the call idempotent; a
            ' different code is refused.
            If Me.Session.Item(SessionIndex).UserLoggedOn = False Then
                If Me.Session.Item(SessionIndex).UserCode = UserCode Then
                    Return True
                Else
                    Message = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & _
                        "User was not logged on to this session"
                    DeveloperMessage = Message
                    Return False
                End If
            End If

            bRtn = Me.Worker.Item(WorkerIndex).oAgora.DTO.User.Logoff(UserCode, Message, DeveloperMessage)

            ' A failed engine logoff keeps its database key in LogoffInsurance, so a later Reset
            ' saves it and UserCleanInsuranceFile deletes it.
            If bRtn = False Then
                Me.LogoffInsurance.Add(Me.Session.Item(SessionIndex).LogonDatabaseKey)
            End If

            ' The session is cleared whether or not the engine logoff succeeded, so a retry takes
            ' the early return above.
            With Me.Session.Item(SessionIndex)
                .UserLoggedOn = False
                .UserKilled = False
                .UserCode = ""
                .UserProfileCode = ""
                .LogonDatabaseKey = ""
                .LogonSessionIndex = 0
                .LogonSessionId = 0

            End With

            Return bRtn
        Catch oError As Exception
            Message = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & _
                 ControlChars.Lf & oError.Message
            DeveloperMessage = Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Replays the insurance file left by a previous Reset: it reads the list, deletes the file so
    ''' it is processed once, and passes each non-blank part of each key to Server.Delete. All
    ''' errors are swallowed, and a missing file simply does nothing.
    ''' </summary>
    Public Sub UserCleanInsuranceFile(ByVal WorkerIndex As Integer)
        Dim oFS As IO.StreamReader
        Dim xPath As String
        Dim oLI As csLogoffInsuranceList
        Dim oSerializer As System.Xml.Serialization.XmlSerializer
        Dim iCnt As Integer
        Dim xArray() As String
        Dim xCnt As Integer
        Dim oErr As Exception

        Try
            ' The flag is set before the file is opened, so a missing or unreadable file is not
            ' tried again until the next Reset.
            _CheckforLogoffInsuranceFileDone = True
            Try
                xPath = IO.Path.GetTempPath() & "\" & "SQS-WS-Logoff.xml"
                oFS = New System.IO.StreamReader(xPath)
                oSerializer = New System.Xml.Serialization.XmlSerializer(Me.LogoffInsurance.GetType)
                oLI = New csLogoffInsuranceList
                oLI = CType(oSerializer.Deserialize(oFS), csLogoffInsuranceList)
                oFS.Close()
                Try
                    ' The file is deleted right after reading and before the deletes run, so a
                    ' failure part-way does not replay the same keys later.
                    Kill(xPath)
                Catch
                End Try
                ' Entries from index 1 up to Length - 1 are processed.
                For iCnt = 1 To oLI.Item.Length - 1
                    'Delete unclosed log off resource
                    '---------------------
                    Try
                        If Trim(oLI.Item(iCnt).DatabaseKey) <> "" Then
                            ' A key may hold several parts joined by "|"; for example "A|B|"
                            ' deletes A and B and skips the blank last part. Each entry has its
                            ' own Try, so one bad key does not stop the rest.
                            xArray = Split(oLI.Item(iCnt).DatabaseKey, "|")
                            For xCnt = 0 To UBound(xArray)
                                If Trim(xArray(xCnt)) <> "" Then
                                    Me.Worker.Item(WorkerIndex).oAgora.Engine.Server.Delete(xArray(xCnt))
                                End If
                            Next
                        End If
                    Catch
                    End Try
                Next
            Catch oErr
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Logs a user on to a session through the given worker and records the engine's logon details
    ''' on the session, even when validation fails. The first logon also loads and caches the
    ''' product list, priming every later worker from it. Errors are appended to the messages and
    ''' returned as INTERNAL_ERROR.
    ''' </summary>
    Public Function UserLogon(ByVal WorkerIndex As Integer, _
                ByVal SessionIndex As Integer, _
                ByVal UserCode As String, _
                ByVal UserPassword As String, _
                ByVal Mode As Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE, _
                ByVal TimeoutMinutes As Integer, _
                ByRef Message As String, _
                ByRef DeveloperMessage As String) As Agora.Engine.csDtoUser.LS_USER_VALIDATE

        Dim xRtn As Agora.Engine.csDtoUser.LS_USER_VALIDATE
        Dim xLogonDatabaseKey As String
        Dim xTimeoutMinutes As Integer
        Dim xTimeoutMinutesConstant As Integer
        Dim iCnt As Integer
        Dim oErr As Exception
        Dim oDummy As Object

        Try

            'Remove old logoff insurance key from Agora.Server.Database table
            '-------------------------------------------------
            If Me._CheckforLogoffInsuranceFileDone = False Then
                ' The first logon since start or Reset replays leftover insurance keys before it
                ' does anything else, using this worker.
                Me._CheckforLogoffInsuranceFileDone = True
                Me.UserCleanInsuranceFile(WorkerIndex)
            End If

            ' A second logon by the same user is accepted as already done; a different user on a
            ' busy session is refused. This check comes before the reset guard.
            If Me.Session.Item(SessionIndex).UserLoggedOn = True Then
                If UserCode = Me.Session.Item(SessionIndex).UserCode Then
                    Return Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK
                Else
                    Message = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & _
                        ControlChars.Lf & "User is already logged on to this active session"
                    DeveloperMessage = Message
                    Return Agora.Engine.csDtoUser.LS_USER_VALIDATE.INTERNAL_ERROR
                End If
            End If
            If _ResetInProgress = True Then
                Message = "Can not start logon user because web service is currenty being restarted"
                DeveloperMessage = Message
                Return Agora.Engine.csDtoUser.LS_USER_VALIDATE.INTERNAL_ERROR
            End If

            ' A timeout of zero or less means the manager's session timeout. For example, with a
            ' default of 30, an input of 0 gives 30 for both the engine call and the stored value.
            xTimeoutMinutesConstant = TimeoutMinutes
            If xTimeoutMinutesConstant <= 0 Then xTimeoutMinutesConstant = Me.Session.Control.SessionTimeOutInMinutes
            xTimeoutMinutes = TimeoutMinutes
            If xTimeoutMinutes <= 0 Then xTimeoutMinutes = Me.Session.Control.SessionTimeOutInMinutes

            ' The engine writes its messages straight into the caller's Message and
            ' DeveloperMessage.
            xRtn = Me.Worker.Item(WorkerIndex).oAgora.DTO.User.Logon(UserCode, UserPassword, Mode, xTimeoutMinutes, Message, DeveloperMessage)

            'Logoff database key
            '-------------------
            xLogonDatabaseKey = Me.Worker.Item(WorkerIndex).oAgora.DTO.User._LogonDatabaseKey

            'Session
            '-------
            With Me.Session.Item(SessionIndex)
                ' Logon index and id are taken from the engine for both success and failure, so
                ' UserKilled and SessionTerminate can later find this logon.
                .LogonSessionIndex = Me.Worker.Item(WorkerIndex).oAgora.DTO.User.LogonSessionIndex
                .LogonSessionId = Me.Worker.Item(WorkerIndex).oAgora.DTO.User.LogonSessionId(.LogonSessionIndex)
                .UserKilled = False

                ' The database key stored here is what Reset saves and UserLogoff adds to
                ' insurance when a logoff fails.
                .LogonDatabaseKey = xLogonDatabaseKey
                .Access.TimeoutMinutes = xTimeoutMinutesConstant
                ' If the manager's timeout is also zero or less, the session gets 60 * 24 * 4 =
                ' 5760 minutes, four days.
                If .Access.TimeoutMinutes <= 0 Then .Access.TimeoutMinutes = 60 * 24 * 4
                If xRtn = Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK Then
                    .UserLoggedOn = True
                Else
                    .UserLoggedOn = False
                End If

                ' The user code is recorded even on a failed logon, so a UserLogoff with the same
                ' code returns True.
                .UserCode = UserCode
                .UserProfileCode = Me.Worker.Item(WorkerIndex).oAgora.Engine.User.ProfileCode
            End With

            'Initialize all Alrivik code (in Worker.Item(WorkerIndex)
            '-------------------------------------------
            If Me.Session.InitializeAlrivikGlobalDone = False Then
                ' Only the first logon reaches this branch. The done flag is set under the session
                ' lock before the product list is loaded, so later logons go to the Else branch
                ' and wait on that lock there.
                Try
                    Me.Worker.Item(WorkerIndex).oAgora.Engine.Debug.Log("UserLogon", "Initialize Alrivik for first time", Agora.Engine.csEngineBaseGlobals.LS_LOG_CATEGORY.IS_INFO)

                    SyncLock Me.Session.ThreadLockObject
                        ' set under the lock: a logon that sees it done waits on this lock until the product list is cached
                        Me.Session.InitializeAlrivikGlobalDone = True
                        ' Locks are taken in the order session then worker; other code that holds
                        ' both must use the same order so the two can't deadlock.
                        SyncLock Me.Worker.ThreadLockObject
                            Me.Session.InitializeAlrivikInProgress = True
                            ' The product list is read once and cached. Each product is then
                            ' looked up on this worker so its engine is primed with every product.
                            Me._ProductListCached = Me.Worker.Item(WorkerIndex).oAgora.DTO.Product.ListGet(False)


                            For iCnt = 0 To UBound(Me._ProductListCached.Item)
                                Me.Worker.Item(WorkerIndex).oAgora.Alchemy.Product.Find(Me._ProductListCached.Item(iCnt).Code)
                            Next
                        End SyncLock
                    End SyncLock
                Catch oErr
                    Message = Message & Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & oErr.Message
                    DeveloperMessage = DeveloperMessage & Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & oErr.Message
                    Return Agora.Engine.csDtoUser.LS_USER_VALIDATE.INTERNAL_ERROR
                Finally
                    ' Finally clears the in-progress flag even when loading fails and the method
                    ' returns INTERNAL_ERROR; the done flag stays set.
                    Me.Session.InitializeAlrivikInProgress = False
                End Try
            Else
                ' Entering and leaving the session lock makes this logon wait until a first-time
                ' load holding that lock has finished.
                SyncLock Me.Session.ThreadLockObject
                    oDummy = Me.Session.ThreadLockObject
                End SyncLock
                ' Seeing the flag still set here only logs a warning; the method goes on and
                ' primes its worker from the cached list.
                If Session.InitializeAlrivikInProgress = True Then
                    Me.Worker.Item(WorkerIndex).oAgora.Engine.Debug.Log("UserLogon", "Session.InitializeAlrivikInProgress = True", Agora.Engine.csEngineBaseGlobals.LS_LOG_CATEGORY.IS_WARNING)
                End If
                For iCnt = 0 To UBound(Me._ProductListCached.Item)
                    Me.Worker.Item(WorkerIndex).oAgora.Alchemy.Product.Find(Me._ProductListCached.Item(iCnt).Code)
                Next
            End If
            Return xRtn
        Catch oError As Exception
            Message = Message & Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & oError.Message
            DeveloperMessage = DeveloperMessage & Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.Lf & oError.Message
            Return Agora.Engine.csDtoUser.LS_USER_VALIDATE.INTERNAL_ERROR
        End Try
    End Function
    ''' <summary>
    ''' Hashes the upper-cased, trimmed user code, the trimmed password and the session id joined by
    ''' dots; for example " abc ", "pw " and "S1" hash the text "ABC.pw.S1".
    ''' </summary>
    Private Function _UserLogonHash(ByVal WorkerIndex As Integer, ByVal UserCode As String, ByVal UserPassword As String, ByVal SessionID As String) As String
        Return Me.Worker.Item(WorkerIndex).oAgora.Engine.Library.HashKeySHA(Trim(UCase(UserCode)) & "." & Trim(UserPassword) & "." & SessionID)
    End Function

    ''' <summary>
    ''' Turns an encrypted single-sign-on token into a session-bound logon token. It decrypts
    ''' Validate with a key built from a fixed prefix and SessionID, finds the user, and recovers
    ''' the password from the user's stored hash. The result is "&lt;SS&gt;" plus text encrypted
    ''' with SessionID. Errors return False with a translated message.
    ''' </summary>
    Public Function UserSingleSignOn(ByVal SessionID As String, _
            ByVal Validate As String, _
            ByVal WorkerIndex As Integer, _
            ByRef ErrorMessage As String, _
            ByRef UserCodeHash As String) As Boolean
        Dim xEncrypt As String
        Dim xUserCode As String
        Dim xUserPassword As String
        Dim xPassword As String
        Dim xValidateClear As String

        Try
            UserCodeHash = ""
            With Me.Worker.Item(WorkerIndex).oAgora.Engine
                ' The key includes SessionID, so a token can only decrypt for the session it was
                ' issued for; an empty result is rejected.
                xValidateClear = .Library.DecryptTripleDES("SSO-KEY-PLACEHOLDER" & SessionID, Validate)
                If Trim(xValidateClear) = "" Then
                    ErrorMessage = .Language.TransMes("@USER_SU_ERR2", Nothing, Nothing, Nothing, Nothing, Nothing) & ControlChars.Lf & ControlChars.Lf & .Language.TransMes("@SETUP_ERROR", Nothing, Nothing, Nothing, Nothing, Nothing)
                    Return False
                End If

                ' A True result from User.Find is treated as an error, and the method returns
                ' False.
                If .User.Find(xValidateClear, True) Then
                    'Verify user code
                    '------------------------------
                    ErrorMessage = .Language.TransMes("@USER_SU_ERR2", Nothing, Nothing, Nothing, Nothing, Nothing) & ControlChars.Lf & ControlChars.Lf & .Language.TransMes("@SETUP_ERROR", Nothing, Nothing, Nothing, Nothing, Nothing)
                    Return False
                End If
                Try
                    xUserCode = .User.Code
                    xPassword = .User.Hash
                    xEncrypt = xUserCode & "." & SessionID
                    ' The stored hash is decrypted with user code "." session id as the key,
                    ' giving the clear password used below.
                    xUserPassword = .Library.DecryptTripleDES(xEncrypt, xPassword)
                    UserCodeHash = _UserLogonHash(WorkerIndex, xUserCode.ToUpper, xUserPassword, SessionID)

                    ' The payload is code, password and time separated by tabs. The format's "hh"
                    ' gives a 12-hour clock.
                    xUserPassword = xUserCode & ControlChars.Tab & xUserPassword & ControlChars.Tab & Format(Now, "yyyy-MM-dd hh:mm:ss")
                    ' The hash and the payload are joined by "-->:" and encrypted with SessionID
                    ' as the key, so only this session can open the token.
                    UserCodeHash = "<SS>" & .Library.EncryptTripleDES(SessionID, UserCodeHash & "-->:" & xUserPassword)

                    Return True
                Catch oError As Exception
                    ErrorMessage = .Language.TransMes("@SETUP_ERROR", Nothing, Nothing, Nothing, Nothing, Nothing) & ControlChars.Lf & "The user name and password caused a hash error"
                    Return False
                End Try

            End With
        Catch oError As Exception
            ErrorMessage = oError.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one SQL statement as a user named in a connection string. It opens a temporary session,
    ''' borrows a heavy worker, logs on, executes, logs off and terminates the session in Finally.
    ''' Any failure, or a missing user name, returns Nothing.
    ''' </summary>
    Function QueryDataSetWithConnection(ByVal ConnectionString As String, _
            ByVal SqlStatement As String) As DataSet
        Dim oConnection() As String

        Dim xUsername As String = ""
        Dim xPassword As String = ""
        Dim xLanguage As String = ""

        Dim xSessionsID As String = ""
        Dim xErrorMessage As String = ""
        Dim xWorker As Integer
        Dim xRtn As DataSet = Nothing

        Dim iCnt As Integer
        Dim oFeedBack As Agora.Engine.csDtoQueryFeedBackList
        Dim xLS As LS_SESSION_START
        Dim xStateIndex As Integer

        'READ AND PARSE CONNECTION STRING
        '--------------------------------
        oConnection = Split(ConnectionString, ";")
        Try
            ' Keys match case-insensitively, and the value is everything after the first "=",
            ' trimmed. For example, " Password= p=1 " gives "p=1". A key written with a space
            ' before "=" does not match, and a parse error is swallowed, leaving empty values.
            For iCnt = 0 To oConnection.Length - 1
                Select Case True
                    Case Trim(oConnection(iCnt).ToUpper) Like "USERNAME=*"
                        xUsername = Trim(Mid(oConnection(iCnt), InStr(oConnection(iCnt), "=") + 1))

                    Case Trim(oConnection(iCnt).ToUpper) Like "PASSWORD=*"
                        xPassword = Trim(Mid(oConnection(iCnt), InStr(oConnection(iCnt), "=") + 1))

                    Case Trim(oConnection(iCnt).ToUpper) Like "LANGUAGE=*"
                        xLanguage = Trim(Mid(oConnection(iCnt), InStr(oConnection(iCnt), "=") + 1))

                End Select
            Next
        Catch
        End Try


        '----------------------------------------------------------------------------
        'WEBGET - Retreive
        '----------------------------------------------------------------------------
        Try

            'NO USER
            '-------
            If xUsername.Trim = "" Then Return xRtn

            ' A blank DevKey lets SessionStart use its default key; the new id comes back through
            ' xSessionsID for the Finally cleanup.
            xLS = Me.SessionStart("", "QueryDataSetWithConnection", LS_SESSION_CONTROL.ASSIGN_ID, xSessionsID, xErrorMessage)
            If xLS <> LS_SESSION_START.OK Then Return xRtn
        Catch
        End Try

        Try
            ' The allocation result is not checked before the logon; a failure there shows up as
            ' an exception caught below.
            xStateIndex = Me.SessionIdIndexGet(xSessionsID)
            xLS = Me.SessionWorkerAllocate(xStateIndex, "QueryDataSetWithConnection", LS_JOB_CAT.IS_HEAVY, xWorker, xErrorMessage)

            ' Timeout 0 makes the logon use the manager's default session timeout.
            If Me.UserLogon(xWorker, xStateIndex, xUsername, xPassword, Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, xErrorMessage, "") <> Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK Then Return xRtn

            ' The result is whatever xRtn holds after ExecuteSqlDotNetDataSet; it starts as
            ' Nothing.
            oFeedBack = Me.Worker.Item(xWorker).oAgora.DTO.Query.ExecuteSqlDotNetDataSet(SqlStatement, xRtn)
            ' Logging off before termination keeps SessionTerminate's own logoff path idle for
            ' this session.
            Call Me.UserLogoff(xWorker, xStateIndex, xUsername, xErrorMessage, "")
        Catch
        Finally
            ' KeepStatus True counts this short session in the terminated statistics.
            If xSessionsID <> "" Then Call Me.SessionTerminate(xSessionsID, True)
        End Try
        Return xRtn
    End Function
    ''' <summary>
    ''' Ends a session: it optionally adds the session to the terminated statistics, logs off its
    ''' database user through a worker and releases the worker, then removes the session from the
    ''' list. Logoff errors are swallowed, so removal still happens.
    ''' </summary>
    Public Function SessionTerminate(ByVal pSessionID As String, _
            Optional ByVal KeepStatus As Boolean = True) As LS_SESSION_TERMINATE
        '*****************************************
        'Terminate Alchemy web service session.
        '*****************************************
        Dim xStateIndex As Integer
        Dim xWorker As Integer
        Dim xUserIndex As Integer
        Dim xLS As LS_SESSION_START
        Dim xProcName As String

        Try
            ' During a reset, nothing is removed and the session is reported as not active; Reset
            ' discards the lists itself.
            If _ResetInProgress = True Then Return LS_SESSION_TERMINATE.SESSION_ID_WAS_NOT_ACTIVE
            If Me.SessionIdExists(pSessionID) = False Then Return LS_SESSION_TERMINATE.SESSION_ID_WAS_NOT_ACTIVE
            xStateIndex = Me.Session.GetIndex(pSessionID)
            ' KeepStatus False, used by the admin report, keeps internal sessions out of the
            ' terminated count and seconds.
            If KeepStatus = True Then
                Me.Session.Terminated.SessionsCount = Me.Session.Terminated.SessionsCount + 1
                Me.Session.Terminated.SessionsAccessSeconds = Me.Session.Terminated.SessionsAccessSeconds + Me.Session.Item(xStateIndex).Access.TotalSeconds
            End If

            With Me.Session.Item(xStateIndex)
                If Me.Session.Item(xStateIndex).UserLoggedOn Then
                    Try
                        ' A session not holding a worker borrows one first. If that fails, the
                        ' logoff is skipped but the session is still removed.
                        xWorker = .WorkerInUseIndex
                        If xWorker = csSessionItem.LS_SESSION_WORKER_UNALLOCATED Then
                            xProcName = ""
                            xLS = Me.SessionWorkerAllocate(xStateIndex, "SessionTerminate", LS_JOB_CAT.IS_HEAVY, xWorker, xProcName)
                            If xLS <> LS_SESSION_START.OK Then GoTo ExitPath
                        End If
                        xUserIndex = .LogonSessionIndex
                        ' The engine-level logoff uses the stored logon index, not the user code,
                        ' and does not touch the session's LogoffInsurance entries.
                        Me.Worker.Item(xWorker).oAgora.DTO.User._Logoff(xUserIndex, False, "", "")
                        Me.SessionWorkerRelease(xStateIndex)
                    Catch
                    End Try
                End If
ExitPath:

            End With
            ' Removal is by id, so it works even though the index may have changed since GetIndex.
            Me.Session.Remove(pSessionID)

            Return csManager.LS_SESSION_TERMINATE.OK
        Catch
            Return csManager.LS_SESSION_TERMINATE.ERROR_OTHER
        End Try
    End Function
    ''' <summary>
    ''' GetIndex returns -1 for an unknown id; any other value means the id is in the list.
    ''' </summary>
    Public Function SessionIdExists(ByVal pSessionID As String) As Boolean
        If Me.Session.GetIndex(pSessionID) = -1 Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Function SessionIdIndexGet(ByVal pSessionID As String) As Integer
        Return Me.Session.GetIndex(pSessionID)

    End Function
    ''' <summary>
    ''' Returns the session's list index, the same value as SessionIdIndexGet, not a worker index.
    ''' </summary>
    Public Function SessionToWorkerMapping(ByVal pSessionID As String) As Integer
        Return Me.Session.GetIndex(pSessionID)
    End Function
    ''' <summary>
    ''' Adds one query's counts to a session's totals and, unless the mode is IS_NONE, to that
    ''' mode's slot. It takes no lock, so callers should hold the session's worker while calling.
    ''' </summary>
    Public Sub SessionStatsUpdate( _
                ByVal SessionIndex As Integer, _
                ByVal TransactionCount As Long, _
                ByVal Columns As Long, _
                Optional ByVal QueryMode As Agora.Engine.csDtoQuery.LS_QUERY_MODE = Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_NONE)
        With Me.Session.Item(SessionIndex).Access
            .TransactionCount = .TransactionCount + TransactionCount
            ' Fields are rows times columns; for example, 50 rows of 8 columns adds 400.
            .DataFieldCount = .DataFieldCount + TransactionCount * Columns
            If QueryMode <> Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_NONE Then
                ' QueryMode is used directly as the slot index, so its value must lie within the
                ' slots SessionStart created, 0 to 6.
                .Queries(QueryMode).Count = .Queries(QueryMode).Count + 1
                .Queries(QueryMode).TransactionCount = .Queries(QueryMode).TransactionCount + TransactionCount
                .Queries(QueryMode).DataFieldCount = .Queries(QueryMode).DataFieldCount + TransactionCount * Columns
                ' Elapsed time is Timer, which counts seconds since midnight, minus the LastTimer
                ' set at allocation; it therefore measures time since the worker was allocated.
                .Queries(QueryMode).Seconds = .Queries(QueryMode).Seconds + (Timer - .LastTimer)
                .Queries(QueryMode).LastTime = Now
            End If
        End With
    End Sub

    ''' <summary>
    ''' Hands a session's worker back and closes its timing. It unbinds the engine from the session,
    ''' counts the access, adds the seconds held, and marks the session unallocated so
    ''' SessionWorkerAllocate can give the worker to another session.
    ''' </summary>
    Public Function SessionWorkerRelease( _
                ByVal StateIndex As Integer) As Boolean

        ' During a reset it returns False without touching state, since the lists are about to be
        ' replaced.
        If _ResetInProgress = True Then Return False 'can happen after Reset() 

        SyncLock Me.Session.ThreadLockObject
            ' Index 0 passes this bounds check; only values below zero or above Count throw.
            If StateIndex < 0 Or StateIndex > Me.Session.Count Then Throw New Exception(Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod().Name & _
                " StateIndex " & StateIndex & " is out of bounds Session.Count=" & Me.Session.Count)
            With Me.Session.Item(StateIndex)
                ' The engine is cleared only when the session actually held a worker, so a
                ' repeated release does not touch another session's worker.
                If .WorkerInUseIndex >= 0 Then
                    Me.Worker.Item(.WorkerInUseIndex).oAgora.Engine.System.SessionId = ""
                    Me.Worker.Item(.WorkerInUseIndex).oAgora.Engine.System.SessionIdUserLogon = 0
                End If


                .Access.Count = .Access.Count + 1
                ' Seconds held is the Timer difference since allocation; for example, allocated at
                ' 100.5 and released at 103.0 adds 2.5 seconds to TotalSeconds.
                .Access.LastSeconds = Timer - .Access.LastTimer
                .Access.TotalSeconds = .Access.TotalSeconds + .Access.LastSeconds
                .Access.LastTime = Now
                .Access.LastTimer = Timer
                .WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED

            End With
        End SyncLock
        Return True
    End Function
    ''' <summary>
    ''' Gives a session a worker for one request, under the session lock. It looks for a free worker
    ''' first, otherwise starts one, and retries up to 1000 times. On success the worker is bound to
    ''' the session's id, language and logon, and the index is returned through WorkerInUseIndex.
    ''' </summary>
    Public Function SessionWorkerAllocate( _
            ByVal StateIndex As Integer, _
            ByVal ProcName As String, _
            ByVal JobCategory As LS_JOB_CAT, _
            ByRef WorkerInUseIndex As Integer, _
            ByRef ErrorMessage As String, _
            Optional ByVal ResetMode As Boolean = False) As LS_SESSION_START

        Dim iCnt1 As Integer
        Dim iCnt2 As Integer
        Dim xList As String
        Dim xWaitCounter As Integer = 0
        Dim xStart As LS_SESSION_START

        ' Only Reset may allocate during a restart, and it passes ResetMode True.
        If _ResetInProgress = True And ResetMode = False Then
            ErrorMessage = "Can not start allocate worker thread to session as web service is currenty being restarted"
            Return LS_SESSION_START.ERROR_START
        End If
        SyncLock Me.Session.ThreadLockObject
            ' The loop retries while still holding the session lock; each pass resets the outputs
            ' and rebuilds the busy list.
            Do While True
                xList = ""
                WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                ErrorMessage = ""
                Try
                    Try
                        'Build up lookup list of worker in use.
                        '--------------------------------------
                        For iCnt1 = 1 To Me.Session.Count
                            ' Busy workers are written as bracketed indexes, such as "[1][3]", so
                            ' a later search can't mistake worker 1 for part of "[11]".
                            If Me.Session.Item(iCnt1).WorkerInUseIndex <> csSessionItem.LS_SESSION_WORKER_UNALLOCATED Then
                                xList = xList & "[" & Me.Session.Item(iCnt1).WorkerInUseIndex.ToString & "]"
                            End If
                        Next

                        'Find a free worker
                        '-------------------
                        If Me.Worker.Count > 0 Then
                            For iCnt2 = 1 To Me.Worker.Count
                                ' The first index not in the busy list is free; for example, with
                                ' "[1][3]" and 4 workers, worker 2 is chosen.
                                If InStr(xList, "[" & iCnt2.ToString & "]") = 0 Or xList = "" Then
                                    'This worker is free!
                                    '--------------------
                                    If Me.Worker.Item(iCnt2).QueryPagingActive = True Then
                                        'Queryresult paging worker does not participate 
                                        'in normal allocation process UNLESS started in 
                                        'IS_QUERY_PAGING MODE AND WITH CORRECT LANGUAGE.
                                        '----------------------------------------
                                        If JobCategory = LS_JOB_CAT.IS_QUERY_PAGING Then
                                            'Alchemy web service is executing a QueryResultPaging 
                                            'command using a worker that was started in 
                                            'IS_QUERY_PAGING MODE,(optimized). The reason for putting a direct connect
                                            'minimizer is because it acts as database adapter for databases that
                                            'can not create multiple DataReaders through the ADO.NET framework.
                                            '------------------------------------------------------------------
                                            If Me.Worker.Item(iCnt2).oAgora.Engine.Language.Translation = Me.Session.Item(StateIndex).Language Then
                                                'Only use this worker if correct language.
                                                '------------------------------------------
                                                Me.Session.Item(StateIndex).WorkerInUseIndex = iCnt2
                                                ' A query-paging worker is given only to a paging
                                                ' job whose session language matches the worker's
                                                ' translation; otherwise the search goes on to the
                                                ' next index.
                                                Exit For
                                            End If
                                        End If
                                    Else
                                        'Use this normal worker.
                                        '-----------------------
                                        Me.Session.Item(StateIndex).WorkerInUseIndex = iCnt2
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                    Catch ex As Exception
                        ErrorMessage = "Alchemy Web Service SessionWorkerAllocate(2)  Exception  " & ex.Message
                        Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        Return LS_SESSION_START.ERROR_OTHER
                    End Try
                    Try
                        'NO WORKER IS FREE. SO A NEW WORKER MUST BE STARTED
                        '-------------------------------------------------
                        If Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED Then
                            ' UseWorkerIndex True makes WorkerStart keep the new or reopened slot
                            ' on this session. Any result other than OK unallocates the session
                            ' and is returned as is.
                            xStart = Me.WorkerStart(Me.Session.Item(StateIndex), True, ErrorMessage, -1)
                            Select Case xStart
                                Case LS_SESSION_START.OK
                                    'Don't change anything
                                Case LS_SESSION_START.ERROR_CONNECTION_FAILED
                                    Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                                    Return LS_SESSION_START.ERROR_CONNECTION_FAILED
                                Case Else
                                    Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                                    Return xStart
                            End Select
                        End If

                        ' The session's index is copied to the output here, so the checks below
                        ' work on what WorkerStart or the search actually set.
                        WorkerInUseIndex = Me.Session.Item(StateIndex).WorkerInUseIndex
                        If WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED Then
                            xWaitCounter = xWaitCounter + 1
                            ' Only after more than 1000 empty passes does it give up with
                            ' ERROR_OTHER.
                            If xWaitCounter > 1000 Then
                                ErrorMessage = "Alchemy Web Service SessionWorkerAllocate could not obtain free worker thread"
                                Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                                Return LS_SESSION_START.ERROR_OTHER
                            Else
                                Continue Do
                            End If
                        End If
                    Catch ex As Exception
                        ErrorMessage = "Alchemy Web Service SessionWorkerAllocate(3)  Exception  " & ex.Message
                        Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        Return LS_SESSION_START.ERROR_OTHER
                    End Try
                    Try
                        If WorkerInUseIndex <> csSessionItem.LS_SESSION_WORKER_UNALLOCATED Then
                            ' A worker with a failed connection is refused with
                            ' ERROR_CONNECTION_FAILED, which callers use to decide on a restart.
                            If Me.Worker.Item(WorkerInUseIndex).ConnectionFailure = True Then
                                ErrorMessage = "Must restart web service because database connections have failed"
                                Return LS_SESSION_START.ERROR_CONNECTION_FAILED
                            End If
                        End If
                    Catch ex As Exception
                        ErrorMessage = "Alchemy Web Service SessionWorkerAllocate(4b)  Exception  " & ex.Message
                        Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        Return LS_SESSION_START.ERROR_OTHER
                    End Try
                    Try
                        'NO WORKER OBJECT FOUND ???
                        '--------------------------
                        If WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED Then
                            ErrorMessage = "Alchemy Web Service SessionWorkerAllocate(4c) failed to find worker object"
                            Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                            Return LS_SESSION_START.ERROR_OTHER
                        Else

                            '************************
                            'START USING FREE WORKER
                            '************************
                            With Me.Session.Item(StateIndex)
                                ' LastTimer set here is the start point that SessionWorkerRelease
                                ' and SessionStatsUpdate measure from.
                                .Access.Count = .Access.Count + 1
                                .Access.LastTime = Now
                                .Access.LastProcName = ProcName
                                .Access.LastTimer = Timer

                                ' Binding id and language makes the shared engine act for this
                                ' session until release clears the id.
                                Me.Worker.Item(WorkerInUseIndex).oAgora.Engine.System.SessionId = .SessionID
                                Me.Worker.Item(WorkerInUseIndex).oAgora.Engine.Language.Translation = .Language
                                If .UserLoggedOn = True Then
                                    ' A session without a logged-on user gets logon index 0 on the
                                    ' worker, so it does not inherit the last user's logon.
                                    Me.Worker.Item(WorkerInUseIndex).oAgora.DTO.User.LogonSessionIndex = .LogonSessionIndex
                                Else
                                    Me.Worker.Item(WorkerInUseIndex).oAgora.DTO.User.LogonSessionIndex = 0
                                End If
                                Me.Worker.Item(WorkerInUseIndex).oAgora.DTO.User.LogonLastActivetySet(.LogonSessionIndex, .Access.LastTime)
                            End With
                            Return LS_SESSION_START.OK
                        End If

                    Catch ex As Exception
                        ErrorMessage = "Alchemy Web Service SessionWorkerAllocate(5)  Exception  " & ex.Message & _
                            ControlChars.Lf & "Session.Count=" & Me.Session.Count & " Index =" & StateIndex & _
                            ControlChars.Lf & "Worker.Item() Index =" & WorkerInUseIndex
                        Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                        Return LS_SESSION_START.ERROR_OTHER
                    End Try
                Catch ex As Exception
                    ErrorMessage = "Alchemy Web Service SessionWorkerAllocate(6)  Exception  " & ex.Message
                    Me.Session.Item(StateIndex).WorkerInUseIndex = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
                    Return LS_SESSION_START.ERROR_OTHER
                Finally
                End Try
            Loop
        End SyncLock
    End Function

End Class
