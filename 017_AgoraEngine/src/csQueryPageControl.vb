' Tracks paged query slots for a session. Add takes a lock on the control object, reuses the first
' slot that is inactive and not aborted, and otherwise grows the Item array by one. It then puts a
' fresh item with the caller's page size, handle and manual-close flag in that slot.
Option Explicit On
<Serializable()> _
Class csQueryPageControlItem
  ''' <summary>
  ''' Equals the item's index in Item, as assigned by Add.
  ''' </summary>
  Public ID As Integer
  Public Active As Boolean
  Public Handle As String
  Public ManualClose As Boolean
  Public FileNameBase As String
  Public FolderBase As String
  Public PageSize As Integer
  Public PageCount As Integer
  Public Completed As Boolean
  ''' <summary>
  ''' An inactive item with Aborted set is never recycled by Add, so its slot stays as it is.
  ''' </summary>
  Public Aborted As Boolean
  Public LastActivity As Date
End Class

<Serializable()> _
Class csQyertPageControl
  Private _Count As Int16 = 0
  Public SessionID As String = ""
  Public FolderSession As String = ""
  Public FolderMain As String = ""
  Public Item() As csQueryPageControlItem
  Public Function Add(ByVal PageSize As Integer, ByVal Handle As String, ByVal ManualClose As Boolean) As csQueryPageControlItem
    Try

      Dim Counter As Integer
      Dim RecycleLogical As Boolean

      ' Holds the lock on this instance so concurrent Add calls cannot pick the same slot or
      ' resize Item at the same time.
      Threading.Monitor.Enter(Me)

      ' Search for a recicly object 
      ' ---------------------------------------------------------------------------
      RecycleLogical = False
      If Not (Me.Item Is Nothing) Then
        For Counter = 0 To Me.Item.Length - 1
          ' The first match wins: with three items where item 1 is inactive and not aborted,
          ' Counter stays 1 and slot 1 is reused.
          If Me.Item(Counter).Active = False And Me.Item(Counter).Aborted = False Then
            RecycleLogical = True
            Exit For
          End If
        Next
      End If


      ' Increase the size of the collectionm or recycle an existing one
      '  ----------------------------------------------------------------------------
      If RecycleLogical = False Then
        If Me.Item Is Nothing Then
          Me._Count = 1
        Else
          ' With three items and none recyclable, _Count becomes 4 and Counter 3, and ReDim
          ' Preserve extends Item to four slots.
          Me._Count = Me.Item.Length + 1
        End If
        Counter = Me._Count - 1
        ReDim Preserve Me.Item(Counter)
      End If

      ' A new item replaces the slot, so a recycled slot's old fields such as FolderBase and
      ' PageCount start from their defaults.
      Me.Item(Counter) = New csQueryPageControlItem
      Me.Item(Counter).Active = True
      Me.Item(Counter).ID = Counter
      Me.Item(Counter).LastActivity = Now
      Me.Item(Counter).PageSize = PageSize
      Me.Item(Counter).Handle = Handle
      Me.Item(Counter).ManualClose = ManualClose
      Return Me.Item(Counter)

    Catch ex As Exception
      Throw ex
    Finally
      ' Releases the lock on both the return and exception paths.
      Threading.Monitor.Exit(Me)
    End Try


  End Function

End Class
