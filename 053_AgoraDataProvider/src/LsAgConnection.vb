' Exposes a paged SQL query web service through the standard IDbConnection interface, with text
' translation and schema helpers on top. Open takes an InternalConnection from the shared pool in
' Counts.gPool and keeps its gateway proxy in mAgora, so Open must run before any query, fetch or
' Translate call. QueryExecute runs SQL and returns the first page, keeping the page handle when
' more pages exist. FetchPage then polls for later pages and closes the handle after the last page
' or on error. PopulateSchemaFromAlchemy builds the schema table that Copy2Table uses to turn a
' record set into a DataTable.
Imports System.Threading
Imports System.Data
Imports System.ComponentModel
Imports Agora.DataProvider.Agora.WS.Fenteno
Imports System.Windows.Forms

''' <summary>
''' Returned feedback items are treated as failures by every query method, and four error categories
''' also mark the pooled connection Broken so that its State reports it.
''' </summary>
Public Class LsAgConnection
    Implements IDbConnection
    Implements IDisposable
    Public Const AGORA_ERROR As Integer = -1

    ''' <summary>
    ''' FetchPage compares this against the elapsed seconds since polling began before giving up on
    ''' a page handle.
    ''' </summary>
    Private Const TIMEOUT_IN_SECONDS As Integer = 20000

    ''' <summary>
    ''' Open gives up after this many failed attempts to get a pooled connection. With 3, the third
    ''' failure raises the error.
    ''' </summary>
    Private Const MAX_TRIES As Integer = 3

    ''' <summary>
    ''' Nothing until ConnectionString is set; the parameterless constructor leaves it that way.
    ''' </summary>
    Private mConnectionString As String

    ''' <summary>
    ''' Set only by Open; most members treat Nothing here as "not connected".
    ''' </summary>
    Private mInternalConnection As InternalConnection
    ''' <summary>
    ''' Cached from the internal connection in Open; every service call in this class goes through
    ''' it.
    ''' </summary>
    Private mAgora As Agora.WS.Fenteno.Alrivik
    ''' <summary>
    ''' Marker username stored when IntegratedSecurity is switched on, in place of real credentials.
    ''' </summary>
    Public Const INTEGRATED_SECURITY_ON As String = "<USE_INTEGRATED_SECURITY>"
    Private mUsername As String = ""
    Private mPassword As String = ""

    'True cumulative couter for this instance
    Private mCounter As Integer = 0
    ''' <summary>
    ''' Tag passed as the first argument to every Counts.Log call, together with mCounter, so log
    ''' lines can be grouped per connection.
    ''' </summary>
    Private mLogTitle As Object = "CONNECTION"

    ''' <summary>
    ''' Stops Dispose from calling Close a second time.
    ''' </summary>
    Private mdisposed As Boolean = False
    ''' <summary>
    ''' While True, the Username and Password setters ignore new values.
    ''' </summary>
    Private mIntegratedSecurity As Boolean = False

    'ThreadId to check for cross thread calls
    Private mThreadId As String = System.Threading.Thread.CurrentThread().Name

    ''' <summary>
    ''' Page handle of the most recent query that reported an active page. QueryExecute closes it on
    ''' failure.
    ''' </summary>
    Private mHandle As String

    ''' <summary>
    ''' Per-instance lock, so concurrent Open calls on one connection do not replace
    ''' mInternalConnection halfway through.
    ''' </summary>
    Private ReadOnly mOpenLock As New Object

    ''' <summary>
    ''' Closes a server-side page handle and clears mHandle. A handle that is Nothing or empty fails
    ''' the &gt; "" test, so no service call is made for it.
    ''' </summary>
    Private Sub CloseQueryHandle(ByVal handle As String)
        If handle > "" Then
            Counts.Log(mLogTitle, "Closing Handle (Handle=" & handle & ")", mCounter.ToString)
            mAgora.QueryPageHandleClose(mInternalConnection.SessionId, handle)
            mHandle = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string instead of failing when Open has not run yet.
    ''' </summary>
    Public ReadOnly Property SessionId() As String
        Get
            If mInternalConnection Is Nothing Then
                Return ""
            Else
                Return mInternalConnection.SessionId
            End If
        End Get
    End Property

    ''' <summary>
    ''' Calls Open on every read, so each access takes a connection from the pool again before
    ''' returning the cached proxy.
    ''' </summary>
    Public ReadOnly Property AgoraEngine() As Agora.WS.Fenteno.Alrivik
        Get
            Open()
            Return mAgora
        End Get
    End Property

    ''' <summary>
    ''' When switched on, the flag is first forced off so the Username and Password setters accept
    ''' the marker and the empty password. It is then set, which locks both values. Switching it off
    ''' leaves the marker username in place.
    ''' </summary>
    Public Property IntegratedSecurity() As Boolean
        Get
            Return mIntegratedSecurity
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                mIntegratedSecurity = False
                Username = INTEGRATED_SECURITY_ON
                Password = ""
            End If
            mIntegratedSecurity = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only, and ignored while integrated security is on. Open overwrites it with the value
    ''' held by the pooled connection.
    ''' </summary>
    Public WriteOnly Property Password() As String
        Set(ByVal Value As String)
            If mIntegratedSecurity = False Then
                mPassword = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ignored on set while integrated security is on. After Open it holds the pooled connection's
    ''' username.
    ''' </summary>
    Public Property Username() As String
        Get
            Return mUsername
        End Get
        Set(ByVal Value As String)
            If mIntegratedSecurity = False Then
                mUsername = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives each instance its own counter value, used to tag its log lines.
    ''' </summary>
    Private Sub Initialize()
        mCounter = Counts.GetNextCounter
    End Sub

    '==============================================================================================================================================
    Public Sub New()
        ' The empty string skips the ConnectionString assignment in the other constructor, so
        ' mConnectionString stays Nothing.
        MyClass.New("")
    End Sub

    '==============================================================================================================================================
    Public Sub New(ByVal pConnectionString As String)
        '--------------------------------------------------------------------------------------------------------------------------------
        ' Date    :	Tuesday, January 9, 2007
        '--------------------------------------------------------------------------------------------------------------------------------

        Initialize()

        ' The argument must not be Nothing, because Length is read before any check.
        If pConnectionString.Length > 0 Then ConnectionString = pConnectionString

    End Sub
    ''' <summary>
    ''' Single-tag lookup with no parameters. It uses a separate service call from the parameterised
    ''' overloads and needs Open to have run first.
    ''' </summary>
    Public Function Translate(ByVal tag As String) As String
        Return mAgora.LanguageTransMes(mInternalConnection.SessionId, tag)
    End Function
    ''' <summary>
    ''' Each parameterised overload sends a one-item list with as many parameter slots as arguments;
    ''' VB array bounds are upper bounds, so values(0) holds one slot. The service fills Description
    ''' in place. On a False result the tag comes back with "!!" appended, so "Welcome" gives
    ''' "Welcome!!".
    ''' </summary>
    Public Function Translate(ByVal tag As String, ByVal P1 As String) As String
        Dim parms As New Agora.WS.Fenteno.csDtoTranslateList
        Dim items(0) As Agora.WS.Fenteno.csDtoTranslationItem
        Dim values(0) As Agora.WS.Fenteno.csDtoTranslationParms

        parms.Item = items
        parms.Item(0) = New Agora.WS.Fenteno.csDtoTranslationItem
        parms.Item(0).Code = tag
        parms.Item(0).Parms = values
        parms.Item(0).Parms(0) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(0).Value = P1
        If mAgora.LanguageTransKeysGet(mInternalConnection.SessionId, parms) Then
            Return parms.Item(0).Description
        Else
            Return tag & "!!"
        End If
    End Function
    ''' <summary>
    ''' Same request shape as the one-parameter overload, with values(1) giving two slots.
    ''' </summary>
    Public Function Translate(ByVal tag As String, ByVal P1 As Object, ByVal P2 As Object) As String
        Dim parms As New Agora.WS.Fenteno.csDtoTranslateList
        Dim items(0) As Agora.WS.Fenteno.csDtoTranslationItem
        Dim values(1) As Agora.WS.Fenteno.csDtoTranslationParms

        parms.Item = items
        parms.Item(0) = New Agora.WS.Fenteno.csDtoTranslationItem
        parms.Item(0).Code = tag
        parms.Item(0).Parms = values
        parms.Item(0).Parms(0) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(0).Value = P1
        parms.Item(0).Parms(1) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(1).Value = P2
        If mAgora.LanguageTransKeysGet(mInternalConnection.SessionId, parms) Then
            Return parms.Item(0).Description
        Else
            Return tag & "!!"
        End If
    End Function
    ''' <summary>
    ''' Three parameter slots, from values(2).
    ''' </summary>
    Public Function Translate(ByVal tag As String, ByVal P1 As Object, ByVal P2 As Object, ByVal P3 As Object) As String
        Dim parms As New Agora.WS.Fenteno.csDtoTranslateList
        Dim items(0) As Agora.WS.Fenteno.csDtoTranslationItem
        Dim values(2) As Agora.WS.Fenteno.csDtoTranslationParms

        parms.Item = items
        parms.Item(0) = New Agora.WS.Fenteno.csDtoTranslationItem
        parms.Item(0).Code = tag
        parms.Item(0).Parms = values
        parms.Item(0).Parms(0) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(0).Value = P1
        parms.Item(0).Parms(1) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(1).Value = P2
        parms.Item(0).Parms(2) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(2).Value = P3
        If mAgora.LanguageTransKeysGet(mInternalConnection.SessionId, parms) Then
            Return parms.Item(0).Description
        Else
            Return tag & "!!"
        End If
    End Function
    ''' <summary>
    ''' Four parameter slots, from values(3).
    ''' </summary>
    Public Function Translate(ByVal tag As String, ByVal P1 As Object, ByVal P2 As Object, ByVal P3 As Object, ByVal P4 As Object) As String
        Dim parms As New Agora.WS.Fenteno.csDtoTranslateList
        Dim items(0) As Agora.WS.Fenteno.csDtoTranslationItem
        Dim values(3) As Agora.WS.Fenteno.csDtoTranslationParms

        parms.Item = items
        parms.Item(0) = New Agora.WS.Fenteno.csDtoTranslationItem
        parms.Item(0).Code = tag
        parms.Item(0).Parms = values
        parms.Item(0).Parms(0) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(0).Value = P1
        parms.Item(0).Parms(1) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(1).Value = P2
        parms.Item(0).Parms(2) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(2).Value = P3
        parms.Item(0).Parms(3) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(3).Value = P4
        If mAgora.LanguageTransKeysGet(mInternalConnection.SessionId, parms) Then
            Return parms.Item(0).Description
        Else
            Return tag & "!!"
        End If
    End Function
    ''' <summary>
    ''' Five parameter slots, from values(4); the fallback result is still the tag plus "!!".
    ''' </summary>
    Public Function Translate(ByVal tag As String, ByVal P1 As Object, ByVal P2 As Object, ByVal P3 As Object, ByVal P4 As Object, ByVal P5 As Object) As String
        Dim parms As New Agora.WS.Fenteno.csDtoTranslateList
        Dim items(0) As Agora.WS.Fenteno.csDtoTranslationItem
        Dim values(4) As Agora.WS.Fenteno.csDtoTranslationParms

        parms.Item = items
        parms.Item(0) = New Agora.WS.Fenteno.csDtoTranslationItem
        parms.Item(0).Code = tag
        parms.Item(0).Parms = values
        parms.Item(0).Parms(0) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(0).Value = P1
        parms.Item(0).Parms(1) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(1).Value = P2
        parms.Item(0).Parms(2) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(2).Value = P3
        parms.Item(0).Parms(3) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(3).Value = P4
        parms.Item(0).Parms(4) = New Agora.WS.Fenteno.csDtoTranslationParms
        parms.Item(0).Parms(4).Value = P5
        If mAgora.LanguageTransKeysGet(mInternalConnection.SessionId, parms) Then
            Return parms.Item(0).Description
        Else
            Return tag & "!!"
        End If
    End Function
    ''' <summary>
    ''' Transactions are rejected outright, so callers written against IDbConnection must not rely
    ''' on them.
    ''' </summary>
    Public Function BeginTransaction() As System.Data.IDbTransaction Implements System.Data.IDbConnection.BeginTransaction
        Throw New NotImplementedException("Begin Transaction not supported by Agora")
    End Function

    Public Function BeginTransaction(ByVal il As System.Data.IsolationLevel) As System.Data.IDbTransaction Implements System.Data.IDbConnection.BeginTransaction
        Throw New NotImplementedException("Begin Transaction not supported by Agora")
    End Function

    ''' <summary>
    ''' The database cannot be switched; Database always reports an empty string.
    ''' </summary>
    Public Sub ChangeDatabase(ByVal databaseName As String) Implements System.Data.IDbConnection.ChangeDatabase
        Throw New NotImplementedException("Not supported by Agora")
    End Sub

    ''' <summary>
    ''' Does nothing when Open never ran. Only the thread whose name was captured when this instance
    ''' was created closes the internal connection; other threads only log the attempt. Both names
    ''' are compared as strings, so two unnamed threads match.
    ''' </summary>
    Public Sub Close() Implements System.Data.IDbConnection.Close

        If mInternalConnection Is Nothing Then Exit Sub

        'Cannot actually close as cross call threads break the zero-affinity criteria
        'Could be multiple fetches or other thread weirdness
        'Best to let the garbage collector call Dispose which will actually close
        If System.Threading.Thread.CurrentThread().Name <> mThreadId Then
            Counts.Log(mLogTitle, "CROSS THREAD CALL to Close connection: " & mInternalConnection.SessionId, mInternalConnection.ID.ToString)
            Exit Sub
        End If

        Counts.Log(mLogTitle, "Closed connection: " & mInternalConnection.SessionId, mInternalConnection.ID.ToString)
        If mInternalConnection IsNot Nothing Then
            mInternalConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Stored as given; it is only passed to the pool in Open, so a change takes effect on the next
    ''' Open.
    ''' </summary>
    Public Property ConnectionString() As String Implements System.Data.IDbConnection.ConnectionString
        Get
            Return mConnectionString
        End Get
        Set(ByVal Value As String)
            Try
                mConnectionString = Value

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reports 0 whatever the time limits used in Open or FetchPage.
    ''' </summary>
    Public ReadOnly Property ConnectionTimeout() As Integer Implements System.Data.IDbConnection.ConnectionTimeout
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The command keeps a reference to this connection, so it shares the session opened here.
    ''' </summary>
    Public Function CreateCommand() As System.Data.IDbCommand Implements System.Data.IDbConnection.CreateCommand
        Return New LsAgCommand(Me)
    End Function

    Public ReadOnly Property Database() As String Implements System.Data.IDbConnection.Database
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Replaces mInternalConnection on every call, with no check for an existing open connection. A
    ''' destroyed pool fails at once. Otherwise up to MAX_TRIES pool requests are made, and any
    ''' final failure is logged and rethrown as an InvalidOperationException that keeps the original
    ''' as its inner exception.
    ''' </summary>
    Public Sub Open() Implements System.Data.IDbConnection.Open
        Dim count As Short = 0
        Dim ex As Exception

        Dim lock As Object = mOpenLock

        SyncLock lock
            Try
                Counts.Log(mLogTitle, "Opening connection..", mCounter.ToString)

                If Counts.gPool Is Nothing Then Throw New Exception("Connection pool has been destroyed")

                Do
                    Try
                        ' Catch ex reuses the local ex declared above. Each failure is logged, and
                        ' the loop retries until the count reaches MAX_TRIES.
                        mInternalConnection = Counts.gPool.Connection(mConnectionString, mUsername, mPassword)
                        mInternalConnection.State = ConnectionState.Open
                        Exit Do
                    Catch ex
                        count += 1
                        Counts.Log(mLogTitle, "CONNECTION OPEN RETRY:" & ex.Message, mCounter.ToString)
                        If count >= MAX_TRIES Then Throw New Exception(ex.Message)
                    End Try
                Loop
                Counts.Log(mLogTitle, "Opened connection: " & mInternalConnection.SessionId, mInternalConnection.ID.ToString)

                'Cache the webservice for this thread/user
                mAgora = mInternalConnection.AgoraGateway
                ' Credentials are copied back from the pooled connection, so the values seen after
                ' Open are the ones the pool used, not necessarily those set before.
                mPassword = mInternalConnection.Password
                mUsername = mInternalConnection.Username

            Catch ex
                Counts.Log(mLogTitle, "CONNECTION OPEN ERROR:" & ex.Message, mCounter.ToString)
                Throw New InvalidOperationException(ex.Message, ex)
            End Try

        End SyncLock

    End Sub

    ''' <summary>
    ''' Closed until Open has run; after that the pooled connection's own state, which query errors
    ''' may have set to Broken.
    ''' </summary>
    Public ReadOnly Property State() As System.Data.ConnectionState Implements System.Data.IDbConnection.State
        Get
            If mInternalConnection Is Nothing Then Return ConnectionState.Closed

            Return mInternalConnection.State

        End Get
    End Property

    ''' <summary>
    ''' mdisposed is set even when Close exits early on a cross-thread call, so a later Dispose will
    ''' not try again.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not mdisposed Then MyClass.Close()
        mdisposed = True
    End Sub

    '==============================================================================================================================================
    Friend Function QueryExecute(ByVal SQL As String) As Agora.WS.Fenteno.csDtoRecordSet
        '--------------------------------------------------------------------------------------------------------------------------------
        ' Date    :	Tuesday, March 6, 2007
        '--------------------------------------------------------------------------------------------------------------------------------
        Dim lSQL As String
        ' Non-empty feedback from the service is always treated as an error.
        Dim qfItem As Agora.WS.Fenteno.csDtoQueryFeedBackList
        Dim rsRows As Agora.WS.Fenteno.csDtoRecordSet = Nothing
        Dim errTitle As String = ""

        Try
            ' Requires a prior Open. A Broken or Closed state is then forced back to Open, so one
            ' failed query does not block the next.
            If mInternalConnection Is Nothing Then Throw New Exception("No datasource connection exists")

            'Make sure the connection is opened
            If mInternalConnection.State <> ConnectionState.Open Then mInternalConnection.State = ConnectionState.Open

            lSQL = SQL
            Dim start, finish As DateTime
            start = Now
            ' rsRows is filled by the call and holds the first page. The timing only feeds the log
            ' line below.
            qfItem = mAgora.QueryExecuteSQL(mInternalConnection.SessionId, lSQL, rsRows)
            finish = Now
            Counts.Log(mLogTitle, "Page 1 fetch took " & finish.Subtract(start).TotalMilliseconds & " milliseconds.)", mCounter.ToString)

            ' Every feedback item's user and developer messages are joined with line breaks into
            ' one exception message. Only the four listed categories also mark the connection
            ' Broken.
            If qfItem.Item IsNot Nothing Then
                For fdx As Integer = 0 To UBound(qfItem.Item)
                    Select Case qfItem.Item(fdx).Category

                        Case LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, LS_QUERY_FEEDBACK_CAT.ERROR_USER_NOT_LOGGED_ON, LS_QUERY_FEEDBACK_CAT.ERROR_USER_KILLED
                            mInternalConnection.State = ConnectionState.Broken

                    End Select
                    errTitle &= qfItem.Item(fdx).UserMessage & vbCrLf & qfItem.Item(fdx).DeveloperMessage & vbCrLf

                Next
                Throw New Exception(errTitle)
            End If

            ' An active page means more pages can be fetched with this handle through FetchPage.
            ' The connection is flagged as fetching until the last page or an error clears it.
            If rsRows.Page.Active Then
                mHandle = rsRows.Page.Handle

                mInternalConnection.Fetching = True
            End If


            Return rsRows

        Catch handledError As Exception
            ' Cleanup is best effort: the Fetching flag is reset and mHandle is closed, and any
            ' error from that is swallowed so the original query error is the one rethrown.
            Try
                ' there could be a problem with the agora webservice
                ' try setting the fetching and sessions to false
                ' and make one more attempt to close the page
                mInternalConnection.Fetching = False
                CloseQueryHandle(mHandle)
            Catch ex As Exception
                ' ignore the error
            End Try
            ' The If guard keeps logging from failing when the error was the missing connection.
            Counts.Log(mLogTitle, "Internal connection = " & If(mInternalConnection Is Nothing, "", mInternalConnection.ID.ToString) & vbCrLf & _
                               " Query Execute Exception: " & handledError.Message & vbLf & SQL, mCounter.ToString)
            Throw handledError
        Finally

        End Try

    End Function

    '==============================================================================================================================================
    Friend Function FetchPage(ByVal Handle As String, ByVal Page As Integer) As Agora.WS.Fenteno.csDtoRecordSet
        '--------------------------------------------------------------------------------------------------------------------------------
        ' Date    :	Tuesday, March 6, 2007
        '--------------------------------------------------------------------------------------------------------------------------------
        Dim qfItem As Agora.WS.Fenteno.csDtoQueryFeedBackList
        ' Filled by QueryPageGet and returned once the page reports finished.
        Dim rsRows As Agora.WS.Fenteno.csDtoRecordSet = Nothing
        Dim errTitle As String = ""
        Dim tries As Long = 0
        Dim finished As Boolean
        Dim start As DateTime

        Try

            start = Now
            ' Polls the same page until the service sets finished. DoEvents keeps the UI message
            ' loop running, and a 5 ms sleep separates polls until the elapsed time reaches
            ' TIMEOUT_IN_SECONDS, which marks the connection Broken.
            Do Until finished
                Application.DoEvents()
                tries += 1
                Counts.Log(mLogTitle, "Fetching page " & Page & " (Handle=" & Handle & ", SessionId = " & mInternalConnection.SessionId & ")", mCounter.ToString)
                qfItem = mAgora.QueryPageGet(mInternalConnection.SessionId, Handle, Page, rsRows, finished)
                ' On feedback the handle is closed before the error is built, with
                ' "user:developer" messages joined by line breaks.
                If qfItem.Item IsNot Nothing Then
                    mAgora.QueryPageHandleClose(mInternalConnection.SessionId, Handle)
                    For fdx As Integer = 0 To UBound(qfItem.Item)
                        Select Case qfItem.Item(fdx).Category

                            Case LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, LS_QUERY_FEEDBACK_CAT.ERROR_USER_NOT_LOGGED_ON, LS_QUERY_FEEDBACK_CAT.ERROR_USER_KILLED
                                mInternalConnection.State = ConnectionState.Broken

                        End Select
                        errTitle &= qfItem.Item(fdx).UserMessage
                        errTitle &= ":"
                        errTitle &= qfItem.Item(fdx).DeveloperMessage
                        errTitle &= vbCrLf
                    Next
                    Throw New Exception(errTitle)
                End If
                If Not finished Then
                    If Now.Subtract(start).TotalSeconds >= TIMEOUT_IN_SECONDS Then
                        mInternalConnection.State = ConnectionState.Broken
                        Throw New Exception("Page handle " & Handle & " timed out")
                    Else
                        Thread.Sleep(5)
                    End If
                End If
            Loop

            Counts.Log(mLogTitle, "Fetched page " & Page & " (Handle=" & Handle & ", SessionId = " & mInternalConnection.SessionId & ")", mCounter.ToString)
            ' After the last page the handle is released and fetching ends, so callers must not
            ' request pages past it with the same handle.
            If rsRows.Page.LastPage Then
                mInternalConnection.Fetching = False
                CloseQueryHandle(Handle)
            End If

            Return rsRows
        Catch ex As Exception
            ' Handle closing on error is best effort and may repeat a close already done above;
            ' its failures are ignored.
            Try
                mInternalConnection.Fetching = False
                CloseQueryHandle(Handle)
            Catch e As Exception
                'ignore the error
            End Try

            ' Uses mInternalConnection without a Nothing check, unlike the logging in
            ' QueryExecute, so it assumes Open has run.
            Counts.Log(mLogTitle, "Internal connection = " & mInternalConnection.ID & vbCrLf & _
                               " Page Fetch Exception: " & ex.Message & vbLf & " (Handle=" & Handle & ", SessionId = " & mInternalConnection.SessionId & ")", mCounter.ToString)
            Throw ex
        End Try


    End Function

    '==============================================================================================================================================
    Friend Function Copy2Table(ByVal schema As System.Data.DataTable, ByVal rs As Agora.WS.Fenteno.csDtoRecordSet) As System.Data.DataTable
        '--------------------------------------------------------------------------------------------------------------------------------
        ' Date    :	Wednesday, April 11, 2007
        '--------------------------------------------------------------------------------------------------------------------------------

        Dim dc As System.Data.DataColumn
        ' Builds a DataTable whose columns follow the schema rows in order, then copies each
        ' record's Value array by position. Column i is filled from Value(i), so both must share
        ' one column order, as PopulateSchemaFromAlchemy provides.
        Dim dt As System.Data.DataTable
        Dim dr As System.Data.DataRow
        Dim rsrow As Integer
        Dim rscol As Short

        dt = New System.Data.DataTable("Data")

        For Each dr In schema.Rows
            ' DataType is stored as text in the schema table and resolved back with Type.GetType.
            dc = New DataColumn(CType(dr("ColumnName"), String), System.Type.GetType(CType(dr("DataType"), String)))
            dt.Columns.Add(dc)
        Next
        ' UBound of an empty Item array is -1, so no rows are added. A Nothing Item array is not
        ' handled.
        For rsrow = 0 To UBound(rs.Item)
            dr = dt.NewRow

            For rscol = 0 To dt.Columns.Count - 1

                ' Only DateTime columns are checked: a value IsDate rejects becomes DBNull rather
                ' than failing the row assignment.
                Select Case LCase(dt.Columns(rscol).DataType.Name)
                    Case "datetime"

                        'this test is just for development on some wrong tests
                        If Not IsDate(rs.Item(rsrow).Value(rscol)) Then
                            dr(rscol) = DBNull.Value
                        Else
                            dr(rscol) = rs.Item(rsrow).Value(rscol)
                        End If
                    Case Else
                        dr(rscol) = rs.Item(rsrow).Value(rscol)

                End Select


            Next
            dt.Rows.Add(dr)

        Next
        Return dt

    End Function

    '==============================================================================================================================================
    Public Function QueryFieldDetailsGet(ByVal Query As Agora.WS.Fenteno.csDtoQueryItem, ByVal CodePath As String) As DataColumn
        '--------------------------------------------------------------------------------------------------------------------------------
        ' Date    :	Tuesday, March 6, 2007
        '--------------------------------------------------------------------------------------------------------------------------------
        Dim qfItem As Agora.WS.Fenteno.csDtoQueryFeedBackList
        ' Set by the service call as an output argument; read only when no feedback was returned.
        Dim fdItem As Agora.WS.Fenteno.csDtoFieldItem = Nothing
        Dim errTitle As String = ""


        ' Returns a detached DataColumn describing one field of a query, named after the field
        ' description and typed through ConvertAgoraTypeToSystemType.
        Try
            If mInternalConnection Is Nothing Then Throw New Exception("No datasource connection exists")

            ' Uses the same feedback handling as FetchPage: "user:developer" lines, with Broken
            ' set for the four error categories.
            qfItem = mAgora.QueryFieldDetailsGet(mInternalConnection.SessionId, Query, CodePath, fdItem)
            If qfItem.Item IsNot Nothing Then
                For fdx As Integer = 0 To UBound(qfItem.Item)
                    Select Case qfItem.Item(fdx).Category
                        Case LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, LS_QUERY_FEEDBACK_CAT.ERROR_USER_NOT_LOGGED_ON, LS_QUERY_FEEDBACK_CAT.ERROR_USER_KILLED
                            mInternalConnection.State = ConnectionState.Broken

                    End Select
                    errTitle &= qfItem.Item(fdx).UserMessage
                    errTitle &= ":"
                    errTitle &= qfItem.Item(fdx).DeveloperMessage
                    errTitle &= vbCrLf

                Next
                Throw New Exception(errTitle)
            End If

            Dim col As New DataColumn
            col.ColumnName = fdItem.Description
            col.MaxLength = fdItem.Attributes.MaxLength
            col.DataType = ConvertAgoraTypeToSystemType(fdItem.DataType)
            Return col

        Catch ex As Exception
            Throw ex
        Finally


        End Try

    End Function

    ''' <summary>
    ''' Maps service field types to .NET types. IS_INTEGER maps to the 16-bit Short and IS_LONG to
    ''' the 32-bit Integer. Time, period and any unlisted type map to String, so new types never
    ''' fail here.
    ''' </summary>
    Private Function ConvertAgoraTypeToSystemType(ByVal Type As Agora.WS.Fenteno.LS_ALCHEMY_FIELD_VARTYPE) As System.Type
        Select Case Type
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY
                Return GetType(Decimal)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
                Return GetType(DateTime)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME
                Return GetType(DateTime)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                Return GetType(DateTime)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
                Return GetType(Double)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER
                Return GetType(Short)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
                Return GetType(Integer)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
                Return GetType(Single)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME
                Return GetType(String)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
                Return GetType(String)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                Return GetType(String)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                Return GetType(String)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE
                Return GetType(Single)
            Case Else
                Return GetType(String)

        End Select
    End Function

    '==============================================================================================================================================
    Friend Function PopulateSchemaFromAlchemy(ByVal rs As Agora.WS.Fenteno.csDtoRecordSet) As System.Data.DataTable
        '--------------------------------------------------------------------------------------------------------------------------------
        ' Date    :	Wednesday, April 11, 2007
        '--------------------------------------------------------------------------------------------------------------------------------
        Dim si As Agora.WS.Fenteno.csDtoRecordSetColumnItem
        ' Builds a table in the GetSchemaTable column layout, with every column typed as String,
        ' and one row per record set column in ordinal order.
        Dim schemaTable As System.Data.DataTable
        Dim newRow As DataRow
        Dim columnName As String
        Dim idx As Integer
        Dim uniqueIdx As Short
        Dim stringType As System.Type = System.Type.GetType("System.String")
        ' Holds the description-based names already used, so repeated descriptions get distinct
        ' column names.
        Dim uniqueColumns As Hashtable

        ' created DataTable
        schemaTable = New DataTable("Schema")
        uniqueColumns = New Hashtable
        Dim col As DataColumn
        ' add the schema columns to the DataTable
        col = New DataColumn("ColumnName", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("ColumnOrdinal", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("ColumnSize", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("NumericPrecision", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("NumericScale", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("DataType", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("ProviderType", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("IsLong", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("AllowDBNull", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("IsReadOnly", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("IsRowVersion", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("IsUnique", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("IsKeyColumn", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("IsAutoIncrement", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("BaseSchemaName", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("BaseCatalogName", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("BaseTableName", stringType)
        schemaTable.Columns.Add(col)

        col = New DataColumn("BaseColumnName", stringType)
        schemaTable.Columns.Add(col)

        ' loop through the rs columns and fill add the corresponding values into the schema table
        For idx = 0 To rs.ColumnCount - 1
            si = rs.Columns.Item(idx)

            ' A column without a description is named by its code path and is not recorded in
            ' uniqueColumns.
            If si.DescriptionWithPath.Length = 0 Then
                columnName = si.CodePath
            Else
                columnName = si.DescriptionWithPath
                ' A repeated description first gets its code path appended, and any remaining
                ' clash gets a counter. With "Name" at "/A/Name" and again at "/B/Name", the
                ' second becomes "Name_/B/Name", and a third identical one becomes
                ' "Name_/B/Name_1". More than 256 tries raises an error.
                If uniqueColumns.ContainsKey(columnName) Then columnName &= "_" & si.CodePath
                Dim origColumnName As String = columnName
                uniqueIdx = 0
                Do While uniqueColumns.ContainsKey(columnName)
                    uniqueIdx += 1
                    If uniqueIdx > 256 Then Throw New Exception("Unable to create unique column name")
                    columnName = origColumnName & "_" & uniqueIdx.ToString
                Loop

                uniqueColumns.Add(columnName, columnName)
            End If
            newRow = schemaTable.NewRow

            newRow("ColumnName") = columnName
            newRow("ColumnOrdinal") = idx
            newRow("ColumnSize") = si.Length
            newRow("NumericPrecision") = Nothing
            newRow("NumericScale") = Nothing
            ' The Type goes into a String column; Copy2Table reads this text back and resolves it
            ' with Type.GetType.
            newRow("DataType") = ConvertAgoraTypeToSystemType(si.DataType)
            newRow("ProviderType") = si.DataType.ToString

            ' Fixed values: each column is reported as nullable, read-only and not part of a key.
            newRow("IsLong") = False
            newRow("AllowDBNull") = True
            newRow("IsReadOnly") = True
            newRow("IsRowVersion") = False
            newRow("IsUnique") = False
            newRow("IsKeyColumn") = False
            newRow("IsAutoIncrement") = False
            newRow("BaseSchemaName") = ""
            newRow("BaseCatalogName") = rs.ProductCode
            newRow("BaseTableName") = FetchBaseTable(si.CodePath) ' returning first part of the field path
            newRow("BaseColumnName") = si.CodePath


            schemaTable.Rows.Add(newRow)
        Next
        Return schemaTable

    End Function

    ''' <summary>
    ''' Returns the second "/"-separated part, which is the first segment after a leading slash.
    ''' "/Customer/Name" splits into "", "Customer" and "Name", giving "Customer". A path without
    ''' "/" gives an empty string.
    ''' </summary>
    Private Function FetchBaseTable(ByVal codepath As String) As String
        Dim baseTable As String

        If codepath.IndexOf("/") >= 0 Then
            baseTable = codepath.Split("/"c)(1)
        Else
            baseTable = ""
        End If

        Return baseTable


    End Function
End Class
