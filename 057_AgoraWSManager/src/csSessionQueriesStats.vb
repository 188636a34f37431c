Public Class csSessionQueriesStats
    Public Count As Long = 0
    Public Seconds As Double = 0
    Public DataFieldCount As Integer = 0
    Public TransactionCount As Integer = 0
    Public LastTime As Date                                 'Date and time of last access
End Class
