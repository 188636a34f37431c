''' <summary>
''' The tree's icon indices: the console's own icon (root node) and one per console application, in
''' console application index order (-1 where an application's icon could not be loaded).
''' Used by LsSystem.InitialiseTreeNode.
''' </summary>
Friend Class TreeNodeIconIndex
    Public Console As Integer = -1
    Public Application As New List(Of Integer)
End Class

''' <summary>
''' The root node of the console tree: the console itself, parent of every application node.
''' Used by LsSystem.InitialiseTreeNode.
''' </summary>
Friend Class RootTreeItem
    Inherits ConsoleTreeItem

    Public Sub New()
        MyBase.New(ProjectDisplayName)
    End Sub

    Public Overrides Sub UpdateIconIndex()
        Icon.IconIndexNoChildren = TreeIconIndex.Console
        Icon.IconIndexExpanded = TreeIconIndex.Console
        Icon.IconIndexExpandedNot = TreeIconIndex.Console
    End Sub

    Public Overrides Sub UpdateConsole()
        oConsole.DisplayObjectUpdate(Nothing, Nothing, DefaultConsolePanel, Nothing)
    End Sub

    Public Overrides Function IsDropAllowed(ByVal DraggedNode As TreeNodeExtender) As Boolean
        Return False
    End Function

    Public Overrides Function IsDropAllowedWithoutTarget() As Boolean
        Return False
    End Function
End Class

''' <summary>
''' The node of one console application under the root; a "..." child of the same type keeps a logged-off
''' application expandable. Used by LsSystem and agConsoleClasses.
''' </summary>
Friend Class ApplicationTreeItem
    Inherits ConsoleTreeItem

    Public ConsoleApplication As ConsoleApplication
    Public ApplicationIndex As Integer
    Public IsInitialisedApplication As Boolean
    Public IsUnavailable As Boolean
    Public Message As String = ""

    Public Sub New(ByVal Text As String, ByVal ConsoleApplication As ConsoleApplication, ByVal ApplicationIndex As Integer)
        MyBase.New(Text)
        Me.ConsoleApplication = ConsoleApplication
        Me.ApplicationIndex = ApplicationIndex
    End Sub

    ''' <summary>
    ''' Logs the application off (the application is asked); False when it refuses.
    ''' </summary>
    Public Function Logoff(ByVal IsSilent As Boolean) As Boolean
        Return ConsoleApplication.Logoff()
    End Function

    ''' <summary>
    ''' Logs the application on; on success its "..." placeholder gives way to the application's own items.
    ''' </summary>
    Public Function Logon(ByVal IsSilent As Boolean, ByVal IsRefresh As Boolean) As ConsoleApplicationLogonResult
        Dim Result As ConsoleApplicationLogonResult = ConsoleApplication.Logon()
        If Result = ConsoleApplicationLogonResult.Succeeded Then
            ChildClear()
            IsExpanded = True
            InitialiseConsoleApplicationPostLogon(ConsoleApplication, Me)
        End If
        Return Result
    End Function

    Public Overrides Sub UpdateIconIndex()
        Dim i As Integer = -1
        If ApplicationIndex < TreeIconIndex.Application.Count Then i = TreeIconIndex.Application(ApplicationIndex)
        Icon.IconIndexNoChildren = i
        Icon.IconIndexExpanded = i
        Icon.IconIndexExpandedNot = i
    End Sub

    ''' <summary>
    ''' An unavailable application shows its message; any other shows the console's default panel.
    ''' </summary>
    Public Overrides Sub UpdateConsole()
        If IsUnavailable Then
            oConsole.DisplayObjectUpdate(Nothing, Nothing, New Agora.Needle.ucPanelLabel(Message), Nothing)
        Else
            oConsole.DisplayObjectUpdate(Nothing, Nothing, DefaultConsolePanel, Nothing)
        End If
    End Sub

    Public Overrides Function IsDropAllowed(ByVal DraggedNode As TreeNodeExtender) As Boolean
        Return False
    End Function

    Public Overrides Function IsDropAllowedWithoutTarget() As Boolean
        Return False
    End Function
End Class
