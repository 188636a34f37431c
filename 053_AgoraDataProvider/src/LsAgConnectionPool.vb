Option Strict Off
Imports System
Imports System.Threading
Imports System.Collections

''' <summary>
''' This pool hands out free connections that match the groomed string and opens new ones up to
''' MAX_CONNECTIONS.
''' </summary>
Friend NotInheritable Class LsAgConnectionPool
    Implements IDisposable

    Private Const MAX_CONNECTIONS As Integer = 10000

    Private Const LOG_TITLE As String = "CONNECTION POOL"
    Private mConnections As New Hashtable 'mConnections is a Hashtable of InternalConnection objects keyed by ID.
    Private Shared _Instance As LsAgConnectionPool
    Private Shared mId As Integer


    Private Shared _mu As New System.Threading.Mutex

    Private mUserCount As Short ' On user context enter, if _Instance reference is nothing, reference _Instance to this
    Private mDisposed As Boolean = False
    Private IsPool As Boolean = False
    Private lockobject As New Object

    Public Sub New()
        ' A pool made this way is not registered as the shared instance.
        MyClass.New(False)
    End Sub

    Public Sub New(ByVal Flag As Boolean)
        ' will not differentiate between app domains just yet
        IsPool = Flag
        'This must be here else stack overflow if one if a siton and create a pool.
        If IsPool = True Then
            ' Registering here means GetInstance finds a pool already set and does not build a
            ' second one.
            _Instance = Me
        End If
    End Sub

    ' ensures that connection pool is mutexed and can only be instantiated once so
    ' not locking will be necessary on consumer side, 

    Public ReadOnly Property GetInstance() As LsAgConnectionPool
        Get

            Dim lockobject As Object
            lockobject = New Object
            ' ensures that a user connection can only be enlisted once
            SyncLock (lockobject)
                ' get a hold of the pool instance and release the mutex
                ' ensures that all steps are completed first till it iterates a second
                ' threads or users will be obstructed.
                LsAgConnectionPool._mu.WaitOne()
                Try

                    If LsAgConnectionPool._Instance Is Nothing Then
                        LsAgConnectionPool._Instance = New LsAgConnectionPool(True)

                    End If

                Catch Ex As Exception
                Finally
                    ' makes sure the Mutexes are really freed on release
                    If mUserCount < Short.MaxValue Then mUserCount += 1

                    ' The mutex is released in Finally so it is freed even if creating the
                    ' pool throws. It must be released on the same thread that waited on it.
                    LsAgConnectionPool._mu.ReleaseMutex()

                End Try
                Return LsAgConnectionPool._Instance
            End SyncLock
        End Get
    End Property

#Region "IDisposable Implementation"
    ' Must implement IDisposable since we are sharing resources (connections
    ' that user does not own, manage, or control but nonetheless can keep
    ' alive by via reference -- GC won't recognize this situation and will leak
    ' This means that we must handle explicitly -> direct implementation of IDisposable
    ' calling class must use Try...Finally or a Using...End Using statement

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Shutdown runs at most once, and later calls to Dispose do nothing.
        If Not mDisposed Then
            Shutdown()
        End If
        mDisposed = True
    End Sub

    Private Sub Shutdown()
        ' Let's be civil here and disconnect the spawned user sessions first.

        ' here we're killing the connection with direct call to kill

        Dim oConn As InternalConnection
        Dim dictEnum As IDictionaryEnumerator

        SyncLock mConnections.SyncRoot
            Try
                dictEnum = mConnections.GetEnumerator()
                ' Every entry, broken or not, gets KillSession, and the entries stay in the
                ' table.
                While dictEnum.MoveNext()
                    oConn = dictEnum.Value
                    oConn.KillSession()
                End While
            Catch
            Finally
            End Try
        End SyncLock

    End Sub
#End Region

#Region "Connection Properties"

    Private Function GroomConnectionString(ByVal constring As String, _
                                    ByVal uid As String, _
                                    ByVal pwd As String) As String
        ' Ensure that user/password are part of the connection string

        ' to facilitate comparison elsewhere, keeping these attributes in exact order is very important.

        Dim ary() As String
        Dim pair As String
        Dim pairTot As String = ""
        Dim delim As String = ""
        Dim i As Short

        ' Pairs are matched by substring, so any pair whose text contains "username" or
        ' "password" is rewritten. For example, "Data Source=db;UserName=old" with uid "bob"
        ' and pwd "pw" becomes "Data Source=db;username=bob;password=pw".
        ary = constring.Split(";")
        For i = 0 To ary.Length - 1
            Dim flgcheck As Boolean
            flgcheck = True 'boolean flag compared against the substring test
            ' Comparing True against the test is the same as testing it. Note that the
            ' password pair is replaced only when a user ID is given, whatever pwd holds.
            If flgcheck = (ary(i).ToLower.IndexOf("username") >= 0 And uid.Length > 0) Then
                ary(i) = "username=" & uid
            ElseIf flgcheck = (ary(i).ToLower.IndexOf("password") >= 0 And uid.Length > 0) Then
                ary(i) = "password=" & pwd
            End If
        Next

        For Each pair In ary
            pairTot += delim & pair
            delim = ";"
        Next

        ' add the uid/pwd again when they aren't appended by the original source
        If pairTot.ToLower.IndexOf("username") < 0 And uid.Length > 0 Then
            pairTot += ";username=" & uid
        End If
        If pairTot.ToLower.IndexOf("password") < 0 And uid.Length > 0 Then
            pairTot += ";password=" & pwd
        End If

        Return pairTot
    End Function

    Public ReadOnly Default Property Connection( _
        ByVal ConnectionString As String, _
        ByVal mdefaultuid As String, _
        ByVal mdefaultpwd As String _
        ) As InternalConnection
        Get
            Dim objinternalconnection As InternalConnection  ' the connection to be returned to a consumer
            Dim mconReturn As InternalConnection
            Dim blnFound As Boolean
            Dim ctEnum As IDictionaryEnumerator
            Dim strConnectionString As String
            Dim lngCount As String = 0

            SyncLock (lockobject)
                Try
                    SyncLock (mConnections.SyncRoot)
                        ' does connection exist in collection
                        If Not mConnections Is Nothing Then
                            Try
                                ' Broken entries are dropped before the scan, so they neither
                                ' match nor count toward the cap. A failure here is ignored.
                                FixConnections()
                            Catch ex As System.Exception                        ' we still have a healthy list of connections.
                            End Try
                            ' Null credentials become empty so the Length checks in
                            ' GroomConnectionString do not throw.
                            If mdefaultuid Is Nothing Then mdefaultuid = ""
                            If mdefaultpwd Is Nothing Then mdefaultpwd = ""
                            ' determine whether connection already exists
                            strConnectionString = GroomConnectionString(ConnectionString, mdefaultuid, mdefaultpwd)
                            ctEnum = mConnections.GetEnumerator
                            While ctEnum.MoveNext()
                                mconReturn = ctEnum.Value
                                ' before adding a new connection, this verifies accessiblity
                                If (mconReturn.State <> ConnectionState.Broken) Then
                                    lngCount += 1
                                End If

                                ' The count includes only non-broken entries visited before a
                                ' match. The scan stops at the first free match, so the cap is
                                ' fully checked only when no free connection fits.
                                If (lngCount > MAX_CONNECTIONS) Then
                                    mconReturn = Nothing
                                    Throw New System.Exception("Maximum number of connections (" & MAX_CONNECTIONS.ToString() & ") exceeded.")
                                End If

                                ' Match by the connection string, the user ID, and state
                                Dim msglog As String = "SEEKING: " + strConnectionString.ToLower
                                msglog += vbCrLf & "CURRENT: " + mconReturn.ConnectionString.ToLower
                                msglog += vbCrLf & "CURRENT STATE: " + mconReturn.Available.ToString
                                ' The match is case-insensitive over the whole groomed string,
                                ' and an entry that is already handed out never matches.
                                blnFound = (mconReturn.ConnectionString.ToLower = strConnectionString.ToLower And mconReturn.Available)
                                If blnFound Then
                                    ' sets the available flag to lock the connection for the threadId holding the session
                                    mconReturn.Available = False ' 0 to 1
                                    Exit While
                                End If
                            End While
                        End If

                        ' doesn't exist or is not available, add it to the collection
                        If Not blnFound Then
                            ' The ID counter is shared by all pool instances and is used as
                            ' the table key. The last entry scanned is let go first, so a
                            ' failure below never marks that unrelated entry Broken.
                            mconReturn = Nothing
                            If (lngCount >= MAX_CONNECTIONS) Then
                                Throw New System.Exception("Maximum number of connections (" & MAX_CONNECTIONS.ToString() & ") exceeded.")
                            End If
                            mId += 1
                            mconReturn = New InternalConnection(strConnectionString, mId, mdefaultuid, mdefaultpwd)
                            mConnections.Add(mId, mconReturn)
                        End If
                    End SyncLock
                    Return mconReturn ' return the connection
                Catch ex As Exception
                    Try
                        If mconReturn IsNot Nothing Then
                            ' Marking the connection Broken lets FixConnections drop it on the
                            ' next request.
                            mconReturn.State = ConnectionState.Broken
                        End If
                    Finally
                        ' Only the message survives; the original exception type and stack
                        ' trace are lost to the caller.
                        Throw New System.Exception(ex.Message)
                    End Try
                Finally
                End Try
            End SyncLock

        End Get
    End Property
#End Region

#Region "Connection Management"


    Private Sub FixConnections()
        Dim oConn As InternalConnection
        Dim ctEnum As IDictionaryEnumerator
        Dim temp As New ArrayList
        Dim id As Integer

        ' this deals with a case when a connection is broken but remains in the list
        ' these seemingly irrelevant connections are to be removed from the list
        ctEnum = mConnections.GetEnumerator
        While ctEnum.MoveNext()
            oConn = ctEnum.Value
            If oConn.State = ConnectionState.Broken Then
                'Do NOT REMOVE HERE - WILL THROW ERROR[MISSALIGNMENT of Objects when enumerating Hashtable]
                'We must remove during itering of Array not Hashtable
                temp.Add(oConn.ID)
            End If
        End While
        For Each id In temp
            mConnections.Remove(id)
        Next
    End Sub

#End Region

End Class
