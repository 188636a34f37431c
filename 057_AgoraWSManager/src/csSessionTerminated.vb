''' <summary>
''' Totals for sessions that have ended; both fields start at zero.
''' </summary>
Public Class csSessionTerminated

    Public SessionsCount As Integer = 0                     'Num of sessions that have ended
    Public SessionsAccessSeconds As Double = 0              'Num seconds access time
End Class
