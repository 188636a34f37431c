''' <summary>
''' Keeps a 1-based array of session items that grows on demand and reuses inactive slots; slot 0
''' stays empty and Count is the highest slot ever used. Add works under a lock on the list.
''' GetIndex scans without a lock. Remove locks each matching item while it swaps in a blank one.
''' The class also holds the shared control settings, terminated-session totals and a lock object
''' for callers.
''' </summary>
Public Class csSessionList

    Public UniqueIdCounter As Long
    Public ThreadLockObject As New Object
    Public InitializeAlrivikGlobalDone As Boolean
    Public InitializeAlrivikInProgress As Boolean
    Public Control As New csSessionControl                  'Session control
    Public Terminated As New csSessionTerminated 'Calls to sessions that have been terminated - not active in new design
    Public StartedAt As Date = Now
    Friend Count As Integer = 0
    Public Item() As csSessionItem                          'Session items

    ''' <summary>
    ''' Takes the first inactive slot in 1..Count, otherwise grows by one. For example, with Count 3
    ''' and slot 2 inactive, slot 2 is reused and Count stays 3; if all three are active, slot 4 is
    ''' used and Count becomes 4. A reused slot gets a fresh item, so earlier statistics in it are
    ''' dropped.
    ''' </summary>
    Public Function Add(ByVal pSessionID As String) As csSessionItem
        Try
            SyncLock Me
                If Me.Count = 0 Then
                End If
                Dim iIndex As Integer = -1
                Dim x As Integer
                If Me.Count > 0 Then
                    For x = 1 To Me.Count
                        If Not Me.Item(x).Active Then
                            iIndex = x
                            Exit For
                        End If
                    Next
                End If
                ' The array grows and the new slot is filled before Count takes it in, so
                ' readers that take no lock never meet a missing slot.
                If iIndex = -1 Then
                    ReDim Preserve Me.Item(Me.Count + 1)
                    iIndex = Me.Count + 1
                End If
                Me.Item(iIndex) = New csSessionItem(pSessionID)
                Me.Item(iIndex).Active = True
                Me.Item(iIndex).Access.StartTime = Now
                If iIndex > Me.Count Then Me.Count = iIndex
                Return Me.Item(iIndex)
            End SyncLock
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the slot of an active item with exactly this ID, or -1 when the ID is blank, the
    ''' list is empty or nothing matches.
    ''' </summary>
    Public Function GetIndex(ByVal pSessionID As String) As Integer
        If Me.Count > 0 Then
            If Trim(pSessionID) = "" Then Return -1
            Dim ix As Integer
            For ix = 1 To Me.Count
                If Me.Item(ix).SessionID = pSessionID AndAlso Me.Item(ix).Active Then
                    Return ix
                End If
            Next
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Deactivates every active item with this ID by replacing it with a new blank, inactive item.
    ''' The slot stays for reuse by Add, Count never shrinks, and the result is always -1.
    ''' </summary>
    Public Function Remove(ByVal pSessionID As String) As Integer
        If Me.Count > 0 Then
            If Trim(pSessionID) = "" Then Return -1
            Dim ix As Integer
            For ix = 1 To Me.Count
                If Me.Item(ix).SessionID = pSessionID Then
                    ' The lock is taken on the old item object, so code holding that item's lock
                    ' finishes before the swap. The replacement is a different object.
                    SyncLock Me.Item(ix)
                        If Me.Item(ix).Active Then
                            Me.Item(ix) = New csSessionItem("")
                        End If
                    End SyncLock
                End If
            Next
        End If
        Return -1
    End Function
End Class
