Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Agora.Needle

''' <summary>
''' This is the tree node bound to one ConsoleTreeItem. Building one builds nodes for its whole
''' subtree.
''' </summary>
Public Class TreeNodeExtender
    Inherits Agora.Needle.NeedleTreeNode
    Implements IConsoleSynchronisable

    Private _ConsoleTreeItem As ConsoleTreeItem

    ''' <summary>
    ''' Used as common constructor. 
    ''' Called when you want to build an entirly new link tree.
    ''' </summary>
    Public Sub New(ByVal ConsoleTreeNode As ConsoleTreeItem)
        ' This must be assigned before Synchronise, which reads everything from it.
        _ConsoleTreeItem = ConsoleTreeNode

        'Set display values and icon
        Me.Synchronise()
    End Sub

    ''' <summary>
    ''' Defines how this link object is synchronised with it's binded tree node.
    ''' </summary>
    Public Sub Synchronise()
        'Display and related link items
        Me.RefreshExtender()

        ' Expansion is applied before the children are rebuilt below.
        If _ConsoleTreeItem.IsExpanded Then Me.Expand()

        'Clear Child Nodes
        Me.Nodes.Clear()

        Dim cti As ConsoleTreeItem
        Dim cte As TreeNodeExtender
        Dim i As Integer
        For i = 0 To (_ConsoleTreeItem.ChildCount - 1)
            cti = _ConsoleTreeItem.ChildGet(i)
            ' Each child's constructor runs Synchronise in turn, so the whole subtree is rebuilt
            ' recursively.
            cte = New TreeNodeExtender(cti)

            If Not cti.ContextMenuStrip Is Nothing Then
                ' This is copied only when the item has one, so a node without one keeps none.
                cte.ContextMenuStrip = cti.ContextMenuStrip
            End If

            'Icon group
            With cti.Icon
                cte.IconIndexNoChildren = .IconIndexNoChildren
                cte.IconIndexExpanded = .IconIndexExpanded
                cte.IconIndexExpandedNot = .IconIndexExpandedNot
                cte.IconIndexLeft = .IconIndexLeft
            End With

            'Update commands.
            Dim j As Integer
            For j = 0 To cti.Commands.Count - 1
                ' The old child nodes were cleared, so the commands are rebound to the new node.
                cti.Commands(j).TreeNodeExtender = cte
            Next

            ' The item's Extender is pointed at the new node, replacing the one discarded by the
            ' clear.
            cti.Extender = cte

            'Update Icon
            cti.RefreshIcon()
            Me.Nodes.Add(cte)
        Next
    End Sub

    Public Sub UpdateConsole() Implements IConsoleSynchronisable.UpdateConsole
        ' This forwards to the bound item. The node itself is not updated here.
        _ConsoleTreeItem.UpdateConsole()
    End Sub

    ''' <summary>
    ''' Used when a children objects have thier own items on console or uplift.
    ''' If a child is no longer needed, such as a receive item being confirmed or when the parent needs to force
    ''' a refresh of all children, this is this routine called
    ''' Replaces ClearChildren by being more selective.
    ''' Only removes this specific item, the rest are left alone.
    '''
    ''' FORCES YOU TO TREAT THE LINK ITEMS HIERARCHIALLY AS IF THEY ARE THEIR CONSOLE TREE COUNTER PARTS.
    ''' </summary>
    Public Sub Remove()
        'Tell the parent to remove its link to this child
        If Not Me.Parent Is Nothing Then CType(Me.Parent, TreeNodeExtender).ChildRemove(_ConsoleTreeItem)

        'Now propogate the remove
        MyBase.Remove()
    End Sub

    ''' <summary>
    ''' Returns the _ConsoleTreeItem item
    ''' </summary>
    Public ReadOnly Property ConsoleTreeItemGet() As ConsoleTreeItem
        Get
            Return Me._ConsoleTreeItem
        End Get
    End Property

    ''' <summary>
    ''' Forces a link item to add the link item child to its console node
    ''' </summary>
    Public Sub ChildAdd(ByVal ConsoleTreeItem As TreeNodeExtender)
        'Add child to the tree node
        Me._ConsoleTreeItem.ChildAdd(ConsoleTreeItem.ConsoleTreeItemGet)
        'Now add child to the link tree item and update its icon
        Me.Nodes.Add(ConsoleTreeItem)
    End Sub

    ''' <summary>
    ''' Forces a console tree item to remove its console tree node child
    ''' </summary>
    Public Sub ChildRemove(ByVal ConsoleTreeItem As ConsoleTreeItem)
        ' This removes the item from the console tree only. The node is removed separately by the
        ' caller.
        Me._ConsoleTreeItem.ChildRemove(ConsoleTreeItem)
    End Sub

    ''' <summary>
    ''' Passes on sync view requirement to console tree item.
    ''' </summary>
    Public Sub RefreshExtender()
        'If text is to be translated, always use an appropriate translate routine.
        MyBase.Text = _ConsoleTreeItem.Text

        MyBase.ContextMenuStrip = _ConsoleTreeItem.ContextMenuStrip
    End Sub

End Class
