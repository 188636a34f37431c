''' <summary>
''' Acts as a go-between for console applications and the host window. It keeps two lists,
''' registered console applications and tree items, and forwards every other request by raising an
''' event. Query methods raise their event with a ByRef argument and return whatever the handlers
''' left in it, so with no handler attached they return the default: 0, False or Nothing. Clear
''' empties both lists in one call. StatusForm is read straight from LsMain, so every instance sees
''' the same form.
''' </summary>
Public Class ConsoleDetail

    ' -------------------------------------------------------
    ' Console Application(s)
    ' -------------------------------------------------------

    Private ConsoleApplications As New List(Of ConsoleApplication)

    Public Sub Clear()
        ConsoleApplications.Clear()
        ' Clears the tree item list together with the applications, so a reset leaves neither list
        ' holding earlier entries.
        TreeNode.Clear()
    End Sub

    Public Sub ConsoleApplicationAdd(ByVal ConsoleApplication As ConsoleApplication)

        Me.ConsoleApplications.Add(ConsoleApplication)

    End Sub

    Public Function ConsoleApplicationCount() As Integer

        Return Me.ConsoleApplications.Count

    End Function

    Public Function ConsoleApplicationGet(ByVal Index As Integer) As ConsoleApplication

        ' List.Item throws ArgumentOutOfRangeException for an index below 0 or at or above
        ' ConsoleApplicationCount, which includes the -1 returned by a failed find.
        Return Me.ConsoleApplications.Item(Index)

    End Function

    Public Event _ConsoleApplicationLogoff(ByRef IsLoggedOff As Boolean, ByVal ConsoleApplication As ConsoleApplication)
    Public Function ConsoleApplicationLogoff(ByVal ConsoleApplication As ConsoleApplication) As Boolean
        ' Starts False, so with no handler attached the application is reported as not logged off.
        Dim IsLoggedOff As Boolean

        RaiseEvent _ConsoleApplicationLogoff(IsLoggedOff, ConsoleApplication)

        Return IsLoggedOff
    End Function

    Public Function FindConsoleApplicationIndexByInternalName(ByVal Name As String) As Integer

        ' Linear scan that returns the first match; e.g. with internal names A, B, B a search for
        ' B gives 1, and a name not in the list gives -1.
        For x As Integer = 0 To ConsoleApplications.Count - 1
            If Me.ConsoleApplications(x).Data.NameInternal = Name Then
                Return x
            End If
        Next

        Return -1

    End Function


    ' -------------------------------------------------------
    ' Tree Icon Add, Update
    ' -------------------------------------------------------

    Public Event _TreeNodeIconAdd(ByVal Icon As Drawing.Icon, ByRef Index As Integer)
    Public Function TreeNodeIconAdd(ByVal Icon As Drawing.Icon) As Integer
        ' Stays 0 if no handler assigns an image index.
        Dim Index As Integer

        RaiseEvent _TreeNodeIconAdd(Icon, Index)

        Return Index
    End Function

    Public Event _TreeUpdate()
    Public Sub TreeUpdate()
        RaiseEvent _TreeUpdate()
    End Sub

    Public Event _TreeUpdateAtNode(ByVal cti As ConsoleTreeItem)
    Public Sub TreeUpdateAtNode(ByVal cti As ConsoleTreeItem)
        RaiseEvent _TreeUpdateAtNode(cti)
    End Sub


    ' -------------------------------------------------------
    ' Tree Events Ignore
    ' -------------------------------------------------------
    Public Event _SetSelectedNode(ByVal Node As TreeNodeExtender)
    Public Sub SetSelectedNode(ByVal Node As TreeNodeExtender)
        RaiseEvent _SetSelectedNode(Node)
    End Sub

    Public Event _GetSelectedNode(ByRef Node As TreeNodeExtender)
    Public Function GetSelectedNode() As TreeNodeExtender
        Dim Node As TreeNodeExtender = Nothing
        ' Left as Nothing when no handler fills it, so callers get Nothing when no selection is
        ' reported.
        RaiseEvent _GetSelectedNode(Node)
        Return Node
    End Function

    Public Event _TreeIgnoreEvents(ByVal Value As Boolean)
    Public Sub TreeIgnoreEvents(ByVal Value As Boolean)
        RaiseEvent _TreeIgnoreEvents(Value)
    End Sub


    ' -------------------------------------------------------
    ' FindNode
    ' -------------------------------------------------------
    Public Event _FindNode(ByVal NodeToFindFullPath As String, ByRef FoundNode As ConsoleTreeItem)
    Public Function FindNode(ByVal NodeToFindFullPath As String) As ConsoleTreeItem
        Dim FoundNode As ConsoleTreeItem = Nothing
        ' Handlers search by full path and assign the match; Nothing comes back when nothing is
        ' found or no handler is attached.
        RaiseEvent _FindNode(NodeToFindFullPath, FoundNode)
        Return FoundNode
    End Function

    ' -------------------------------------------------------
    ' Update Display
    ' -------------------------------------------------------
    Public Event _DisplayObjectUpdate(ByVal ms As Windows.Forms.MenuStrip, ByVal ts As Windows.Forms.ToolStrip, ByVal Panel As Windows.Forms.UserControl, ByVal ss As Windows.Forms.StatusStrip)

    Public Sub DisplayObjectUpdate(ByVal ms As Windows.Forms.MenuStrip, ByVal ts As Windows.Forms.ToolStrip, ByVal Panel As Windows.Forms.UserControl, ByVal ss As Windows.Forms.StatusStrip)

        ' The four display parts are passed on to the handlers unchecked, so any of them may be
        ' Nothing.
        RaiseEvent _DisplayObjectUpdate(ms, ts, Panel, ss)

    End Sub

    ' -------------------------------------------------------
    ' Create (Generate) Default Menustrip / Toolstrip 
    ' -------------------------------------------------------
    Public Event _GenerateDefaultMenuStrip(ByRef ms As Windows.Forms.MenuStrip)
    Public Sub GenerateDefaultMenuStrip(ByRef ms As Windows.Forms.MenuStrip)

        ' ms is ByRef so a handler can build a new strip and hand it back to the caller; the tool,
        ' context menu and status strip methods below work the same way.
        RaiseEvent _GenerateDefaultMenuStrip(ms)

    End Sub

    Public Event _GenerateDefaultToolStrip(ByRef ts As Windows.Forms.ToolStrip)
    Public Sub GenerateDefaultToolStrip(ByRef ts As Windows.Forms.ToolStrip)

        RaiseEvent _GenerateDefaultToolStrip(ts)

    End Sub

    Public Event _GenerateDefaultContextMenuStrip(ByRef cms As Windows.Forms.ContextMenuStrip)
    Public Sub GenerateDefaultContextMenuStrip(ByRef cms As Windows.Forms.ContextMenuStrip)

        RaiseEvent _GenerateDefaultContextMenuStrip(cms)

    End Sub

    Public Event _GenerateDefaultStatusStrip(ByRef ss As Windows.Forms.StatusStrip)
    Public Sub GenerateDefaultStatusStrip(ByRef ss As Windows.Forms.StatusStrip)

        RaiseEvent _GenerateDefaultStatusStrip(ss)

    End Sub

    ' -------------------------------------------------------
    ' Update Tree
    ' -------------------------------------------------------

    Private TreeNode As New List(Of ConsoleTreeItem)

    Public Sub TreeNodeAdd(ByVal ConsoleTreeItem As ConsoleTreeItem)

        Me.TreeNode.Add(ConsoleTreeItem)

    End Sub

    Public Function TreeNodeCount() As Integer

        Return Me.TreeNode.Count

    End Function

    Public Function TreeNodeGet(ByVal Index As Integer) As ConsoleTreeItem

        Return Me.TreeNode.Item(Index)

    End Function


    ' -------------------------------------------------------
    ' Panel Tag (used to save state of the Panel (if any))
    ' -------------------------------------------------------
    Public Event _PanelTagGet(ByRef o As Object)

    Public Function PanelTagGet() As Object
        Dim o As Object = Nothing

        ' Returns whatever state object the handler keeps for the panel, or Nothing if there is
        ' none.
        RaiseEvent _PanelTagGet(o)

        Return o

    End Function


    ' -------------------------------------------------------
    ' Form Event(s)
    ' -------------------------------------------------------
    Public Event _FormActivate()

    Public Sub FormActivate()

        RaiseEvent _FormActivate()

    End Sub

    Public Event _Refresh()

    Public Sub Refresh()

        RaiseEvent _Refresh()

    End Sub

    Public Event _FormWindowLock()

    Public Sub FormWindowLock()

        RaiseEvent _FormWindowLock()

    End Sub

    Public Event _FormWindowUnlock()

    Public Sub FormWindowUnlock()

        RaiseEvent _FormWindowUnlock()

    End Sub

    Public Event _FormOwner(ByRef Owner As Windows.Forms.IWin32Window)

    Public Function FormOwner() As Windows.Forms.IWin32Window
        Dim Owner As Windows.Forms.IWin32Window = Nothing

        ' Owner is Nothing when no handler supplies a window.
        RaiseEvent _FormOwner(Owner)

        Return Owner

    End Function


    ' -------------------------------------------------------
    ' StatusForm
    ' -------------------------------------------------------

    Public ReadOnly Property StatusForm() As StatusForm
        Get
            ' Reads LsMain's shared StatusForm on each access instead of holding its own
            ' reference.
            Return LsMain.StatusForm
        End Get
    End Property


    ' -------------------------------------------------------
    ' Automation Tasks
    ' -------------------------------------------------------

    Public Event _AutomationTaskWriteErrorFile(ByVal Errors As List(Of String))

    Public Sub AutomationTaskWriteResultFile(ByVal Details As List(Of String))

        ' Errors
        RaiseEvent _AutomationTaskWriteErrorFile(Details)

    End Sub

End Class
