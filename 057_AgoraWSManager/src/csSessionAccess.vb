''' <summary>
''' Access times and counters for one session. StartTime is stamped by csSessionList.Add, and
''' the other fields start at zero or blank.
''' </summary>
Public Class csSessionAccess
    Public StartTime As Date                                'Date and time session was created
    Public LastTime As Date                                 'Date and time of most recent access
    Public LastTimer As Double = 0                          'System time in seconds of last access
    Public LastSeconds As Double = 0                        'Num seconds execution time for most recent access
    Public LastProcName As String = ""                      'Procedure in most recent access
    Public Count As Integer = 0                             'Num of accesses
    Public TotalSeconds As Double = 0                       'Num seconds access time
    Public TimeoutMinutes As Integer = 0
    Public DataFieldCount As Integer = 0                    'Num of data field processed
    Public TransactionCount As Integer = 0                  'Num of transactions processed
    ''' <summary>
    ''' Declared with upper bound 6, so seven slots, indexes 0 to 6; New does not fill them, so
    ''' each stays Nothing until assigned.
    ''' </summary>
    Public Queries(6) As csSessionQueriesStats

    Public Sub New()
    End Sub

End Class
