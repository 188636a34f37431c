Public Class csWorkerList
    Friend Count As Integer = 0
    Public ThreadLockObject As New Object
    Public ThreadLockWorkerStartObject As New Object
    Public Item() As csWorkerItem


    ''' <summary>
    ''' Appends a new worker and returns its 1-based index; Item(0) stays unused.
    ''' </summary>
    Public Function Add() As Integer
        SyncLock Me
            Try
                ' Count takes the new slot in last, so readers without the lock stay inside the array.
                ReDim Preserve Me.Item(Me.Count + 1)
                Me.Item(Me.Count + 1) = New csWorkerItem
                Me.Count += 1
                Return Me.Count
            Catch ex As Exception
                Throw ex
            End Try
        End SyncLock
    End Function

End Class
