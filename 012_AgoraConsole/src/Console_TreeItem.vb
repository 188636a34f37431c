''' <summary>
''' Defines icon-index settings and an abstract tree node holding ordered children, a parent link, a
''' command list and a display extender. ChildAdd sets each child's Parent, and derived classes
''' supply console updates and drop rules. Refresh refreshes the extender first, then RefreshIcon
''' lets a subclass recompute icon indexes through UpdateIconIndex before copying them across.
''' CommandSort orders commands by group display order, then by command display order.
''' </summary>
Public Class ConsoleTreeItemIconDetail
  ''' <summary>
  ''' Every index starts at -1, and IconIndexLeft starts as a one-element array holding -1 rather
  ''' than an empty array.
  ''' </summary>
  Public IconIndexNoChildren As Integer = -1
  Public IconIndexExpanded As Integer = -1
  Public IconIndexExpandedNot As Integer = -1
  Public IconIndexLeft() As Integer = New Integer() {-1}
End Class

Public MustInherit Class ConsoleTreeItem
  Implements IConsoleSynchronisable
  Implements IDragDroppable
  Implements ICloneable

  Protected Child As ArrayList = New ArrayList
  Private _Commands As New List(Of Command)
  Public Text As String
  Public IsExpanded As Boolean
  Public Extender As TreeNodeExtender
  Public Icon As New ConsoleTreeItemIconDetail
  Public Parent As ConsoleTreeItem

  Private _ContextMenuStrip As System.Windows.Forms.ContextMenuStrip

  Public Sub ChildAdd(ByVal ConsoleItem As ConsoleTreeItem)
    Me.Child.Add(ConsoleItem)
    ConsoleItem.Parent = Me
  End Sub

  ''' <summary>
  ''' An out-of-range index or an entry that is not a ConsoleTreeItem throws inside the Try and
  ''' yields Nothing.
  ''' </summary>
  Public Function ChildGet(ByVal Index As Integer) As ConsoleTreeItem
    Try
      Return CType(Me.Child.Item(Index), ConsoleTreeItem)
    Catch
    End Try

    Return Nothing
  End Function

  Public Function ChildCount() As Integer
    Return Me.Child.Count
  End Function

  Public Sub ChildRemove(ByVal ConsoleItem As ConsoleTreeItem)
    Me.Child.Remove(ConsoleItem)
  End Sub

  Public Sub ChildRemoveAt(ByVal Index As Integer)
    Me.Child.RemoveAt(Index)
  End Sub

  Public Sub ChildClear()
    Me.Child.Clear()
  End Sub

  Public Sub ChildInsert(ByVal Index As Integer, ByVal ConsoleItem As ConsoleTreeItem)
    Me.Child.Insert(Index, ConsoleItem)
  End Sub

  ''' <summary>
  ''' Matches by reference, not by equality, and returns -1 when the item is absent.
  ''' </summary>
  Public Function FindChildIndex(ByVal Item As ConsoleTreeItem) As Integer

    For t As Integer = 0 To Me.Child.Count - 1
      If Me.Child(t) Is Item Then
        Return t
      End If

    Next

    'Not found, so go with this?
    Return -1

  End Function

  Public Sub New(ByVal Text As String)
    Me.Text = Text
    Me.IsExpanded = True
  End Sub

  '      derived classes implement these interfaces.
  Public MustOverride Sub UpdateConsole() Implements IConsoleSynchronisable.UpdateConsole

  Public MustOverride Function IsDropAllowed(ByVal DraggedNode As TreeNodeExtender) As Boolean Implements IDragDroppable.IsDropAllowed

  Public MustOverride Function IsDropAllowedWithoutTarget() As Boolean Implements IDragDroppable.IsDropAllowedWithoutTarget

  ''' <summary>
  ''' Raised by an item's periodic update with the data it shows and the user it shows it for.
  ''' </summary>
  Public Event AgoraUpdate(ByVal Item As ConsoleTreeItem, ByVal Data As Object, ByVal UserGuid As String)

  Protected Sub RaiseAgoraUpdate(ByVal Data As Object, ByVal UserGuid As String)
    RaiseEvent AgoraUpdate(Me, Data, UserGuid)
  End Sub

  Public Property Commands() As List(Of Command)
    Get
      Return Me._Commands
    End Get
    Set(ByVal Value As List(Of Command))
      Me._Commands = Value
    End Set
  End Property

  ''' <summary>
  ''' The base behaviour ignores ExpandedGuids, reports that no refresh is needed and returns True.
  ''' </summary>
  Public Overridable Function Expand(ByRef IsRefreshRequired As Boolean, ByVal ExpandedGuids() As String) As Boolean

    IsRefreshRequired = False
    Return True
  End Function


  '		This clone function was added for the vision console
  'In order to make the console panel mechanism as doggy proof as possible
  Public Function Clone() As Object Implements ICloneable.Clone

    ' MemberwiseClone is shallow, so the clone shares Commands, Icon, Parent and ContextMenuStrip
    ' with the original.
    Dim obj As Object = Me.MemberwiseClone
    Dim cti As ConsoleTreeItem = CType(obj, ConsoleTreeItem)
    ' The new list keeps the clone from adding into the original's list, and ChildAdd points each
    ' recursively cloned child's Parent at the clone.
    cti.Child = New ArrayList

    For i As Integer = 0 To ChildCount() - 1
      cti.ChildAdd(CType(ChildGet(i).Clone, ConsoleTreeItem))
    Next
    ' A new extender bound to the clone keeps display nodes from being shared.
    cti.Extender = New TreeNodeExtender(cti)



    Return obj

  End Function

  Public Overridable Sub UpdateIconIndex()
  End Sub


  Public Overridable Shadows Sub RefreshExtender()
    Me.Extender.RefreshExtender()
  End Sub

  ''' <summary>
  ''' Does nothing when there is no extender, and the extender is refreshed before the icon indexes
  ''' are reapplied.
  ''' </summary>
  Public Shadows Sub Refresh()
    'Bail if there is no extender.
    If Me.Extender Is Nothing Then Exit Sub

    Me.RefreshExtender()
    Me.RefreshIcon()
  End Sub
  Public Sub RefreshIcon()
    'Bail if there is no extender.
    If Me.Extender Is Nothing Then Exit Sub
    ' Subclasses recompute Icon here. IconIndexLeft is then copied as an array reference, so later
    ' edits to that array reach the extender.
    Me.UpdateIconIndex()

    Me.Extender.IconIndexNoChildren = Me.Icon.IconIndexNoChildren
    Me.Extender.IconIndexExpanded = Me.Icon.IconIndexExpanded
    Me.Extender.IconIndexExpandedNot = Me.Icon.IconIndexExpandedNot
    Me.Extender.IconIndexLeft = Me.Icon.IconIndexLeft

  End Sub

  ''' <summary>
  ''' Builds a fresh extender for this item and reapplies the stored context menu and icon indexes,
  ''' without calling UpdateIconIndex.
  ''' </summary>
  Public Sub ResetExtender()
    'v4.00: used to refresh the node, an 'under the covers' replacement.

    Me.Extender = New TreeNodeExtender(Me)
    If Me._ContextMenuStrip IsNot Nothing Then Me.Extender.ContextMenuStrip = Me._ContextMenuStrip
    Me.Extender.IconIndexExpanded = Me.Icon.IconIndexExpanded
    Me.Extender.IconIndexExpandedNot = Me.Icon.IconIndexExpandedNot
    Me.Extender.IconIndexNoChildren = Me.Icon.IconIndexNoChildren
    Me.Extender.IconIndexLeft = Me.Icon.IconIndexLeft

  End Sub

  Property ContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
    Get
      Return Me._ContextMenuStrip
    End Get
    Set(ByVal Value As System.Windows.Forms.ContextMenuStrip)
      Me._ContextMenuStrip = Value
    End Set
  End Property


  Public Sub CommandSort()
    ' List.Sort is not stable, so commands with equal keys may swap order.
    Me._Commands.Sort(AddressOf Me.CompareCommandsUsingDisplayOrder)
  End Sub

  Private Function CompareCommandsUsingDisplayOrder(ByVal x As Command, ByVal y As Command) As Integer
    'See if index zero is either greater than, less than or equal to index 1

    If x Is Nothing Then
      If y Is Nothing Then
        Return 0
      Else
        Return -1
      End If
    Else
      If y Is Nothing Then
        Return 1
      End If
    End If

    ' Group order decides first, so group 1, order 5 sorts before group 2, order 0.
    If x.CommandGroupDisplayOrder > y.CommandGroupDisplayOrder Then
      Return 1
    ElseIf x.CommandGroupDisplayOrder < y.CommandGroupDisplayOrder Then
      Return -1
    End If

    If x.CommandDisplayOrder > y.CommandDisplayOrder Then
      Return 1
    ElseIf x.CommandDisplayOrder < y.CommandDisplayOrder Then
      Return -1
    End If

    Return 0

  End Function


End Class
