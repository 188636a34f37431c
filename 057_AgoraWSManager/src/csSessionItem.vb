Imports Agora.Engine.csEngineConstants

Public Class csSessionItem

    ''' <summary>
    ''' Marks WorkerInUseIndex and csWorkerItem.Index as having no worker; -1 can never match a
    ''' worker list index, which starts at 1.
    ''' </summary>
    Public Const LS_SESSION_WORKER_UNALLOCATED As Integer = -1

    Public Active As Boolean = False                        'Is session active
    Public SessionID As String = ""                         'The unique session id
    Public LogonSessionIndex As Integer = 0
    Public LogonSessionId As Decimal = 0
    Public ClientReference As String = ""
    Public UserCode As String = ""                          'The logged on user code or blank is none
    Public UserLoggedOn As Boolean = False                  'User logged on or just simple database connected.
    Public UserKilled As Boolean = False                    'Logged on user internally killed by system administrator
    Public UserKilledDetectedAt As Date                     'Time and date when killed was detected
    Public UserProfileCode As String = ""                   'The users primary profile code
    Public WorkerInUseIndex As Integer = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
    Public Access As New csSessionAccess                    'Session access details and statistics
    Public Language As LS_LANGUAGE                          'For future extension
    Public DevKey As String = ""                            'Developer logon key
    Public LogonDatabaseKey As String = ""                  'The unique key to logon to a client

    ''' <summary>
    ''' Only the id is set here; csSessionList.Add marks the item active and stamps its start
    ''' time.
    ''' </summary>
    Public Sub New(ByVal pSessionID As String)
        SessionID = pSessionID
    End Sub

End Class
