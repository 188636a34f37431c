Imports Agora.Needle
''' <summary>
''' Represents the engine/javascript wrapper/service etc ConsoleApplication parts are placed in
''' </summary>
Public MustInherit Class ConsoleApplication

    ''' <summary>
    ''' Values for application coded in dll locator
    ''' </summary>
    Public Data As ConsoleApplicationDetail

    ''' <summary>
    ''' True reference to console tree item. Is used in ID'ing applications with
    ''' external console applications
    ''' </summary>
    Private _TreeItem As ConsoleTreeItem

    ''' <summary>
    ''' Exposes the console with event logging, messaging and refreshing abilities
    ''' </summary>
    Public MustOverride Sub ConsolePass(ByVal Console As ConsoleDetail)

    ''' <summary>
    ''' Reveals other console applications loaded on console, not just the ones created
    ''' at the start of your console application. Whenever an application is added at run time this routine is called for all applicaitons.
    ''' This allows you to check if other applications with whom you integrate are loaded. or implemented, show or hide tree nodes
    ''' add to generic structures etc...
    ''' </summary>
    Public MustOverride Sub ConsoleApplicationPass(ByVal ConsoleApplication As ConsoleApplication)

    ''' <summary>
    ''' Occurs when ConsoleApplication is initialised after a successful login.
    ''' </summary>
    Public MustOverride Function IsLoggedOnWhenConsoleInitialises() As ConsoleApplicationLogonResult

    ''' <summary>
    ''' Requests the console application to log on.
    ''' </summary>
    Public MustOverride Function Logon() As ConsoleApplicationLogonResult

    ''' <summary>
    ''' Requests the console application to log off.
    ''' </summary>
    Public MustOverride Function Logoff() As Boolean

    ''' <summary>
    ''' Called to initialise console application after construction, (generally on refresh)
    ''' </summary>
    Public MustOverride Sub Initialise()

    ''' <summary>
    ''' Called to indicate if application is logged on, if login is implemented
    ''' </summary>
    Public MustOverride ReadOnly Property IsLoggedOn() As Boolean

    ''' <summary>
    ''' Called by to tell the console application to clean up after the console has moved on
    ''' </summary>
    Public MustOverride Sub Finish()

    'Visible display

    ''' <summary>
    ''' Occurs when application adds itself to console tree while initialising.
    ''' </summary>
    Public MustOverride Sub TreeNodePopulate(ByVal ConsoleTreeItem As ConsoleTreeItem)

    ''' <summary>
    ''' Common constructor
    ''' </summary>
    Public Sub New(ByVal NameInternal As String)
        ' Data is a structure held in this field, so this sets the name in place on this
        ' instance's copy. The other detail members stay Nothing until Data is assigned as a
        ' whole.
        Data.NameInternal = NameInternal
    End Sub

    ''' <summary>
    ''' Requests the console application get Silently Logged on. This is used on the automation tasks
    ''' </summary>
    Public Overridable Function LogonSilent(ByVal ApplicationDetails As AutomationTaskFileForApplications) As ConsoleApplicationLogonResult
        ' The default reports silent logon as unavailable. Automation tasks can only log this
        ' application on if a subclass overrides this.
        Return ConsoleApplicationLogonResult.Unavailable
    End Function

    ''' <summary>
    ''' Displays current message
    ''' </summary>
    Public Overridable Function Message() As String
        ' An empty string means there is no current message.
        Return ""
    End Function

    ''' <summary>
    ''' Get reference to the treeitem associated with and used for console connection to application
    ''' </summary>
    Public Property ConsoleTreeItem() As ConsoleTreeItem
        Get
            Return _TreeItem
        End Get
        Set(ByVal value As ConsoleTreeItem)
            _TreeItem = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at top of ConsoleTreeItems for this application type, and calls every tree node of specified type to be updated through specified routine
    ''' </summary>
    ''' <param name="TypeFullNameToFind">The full name of the type of console tree tem you want to to be updated</param>
    ''' <param name="Updater">The code you want execute for every item of the specified type when found</param>
    Public Sub EnumerateConsoleTreeItemForUpdate(ByVal TypeFullNameToFind As String, ByVal Updater As IConsoleTreeItemEnumeratorUpdater)
        ' ConsoleTreeItem must be set before this is called, because enumeration starts from the
        ' item it holds.
        Me.EnumerateConsoleTreeItemForUpdate(_TreeItem, TypeFullNameToFind, Updater)
    End Sub

    ''' <summary>
    ''' Starts at specified ConsoleTreeItems, and calls every tree node of specified type to be updated through specified routine
    ''' </summary>
    ''' <param name="cti">The ConsoleTreeItem you want to enumerate and update.</param>
    ''' <param name="TypeFullNameToFind">The full name of the type of console tree tem you want to to be updated</param>
    ''' <param name="Updater">The code you want execute for every item of the specified type when found</param>
    Public Sub EnumerateConsoleTreeItemForUpdate(ByVal cti As ConsoleTreeItem, ByVal TypeFullNameToFind As String, ByVal Updater As IConsoleTreeItemEnumeratorUpdater)
        ' Only the children of cti are tested. cti itself is never passed to the updater, even
        ' when its type matches.
        Dim i As Integer
        For i = 0 To cti.ChildCount() - 1
            EnumerateConsoleTreeItemForUpdateHelper(cti.ChildGet(i), TypeFullNameToFind, Updater)
        Next
    End Sub

    ''' <summary>
    ''' This is a depth-first walk in child order. Once a node matches, its descendants are not
    ''' searched, so a matching node nested under another matching node is never updated.
    ''' </summary>
    Private Sub EnumerateConsoleTreeItemForUpdateHelper(ByVal cti As ConsoleTreeItem, ByVal TypeFullNameToFind As String, ByVal Updater As IConsoleTreeItemEnumeratorUpdater)
        ' The type name must match exactly and include the namespace. A subclass of the wanted
        ' type has a different FullName and is walked through rather than updated.
        If cti.GetType().FullName = TypeFullNameToFind Then
            Updater.Execute(cti)
        Else
            Dim i As Integer
            For i = 0 To cti.ChildCount() - 1
                EnumerateConsoleTreeItemForUpdateHelper(cti.ChildGet(i), TypeFullNameToFind, Updater)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Used to show the about brief screen. There is often an image/icon to support it, a version text box and feature list.
    ''' </summary>
    Public Overridable Sub ShowAbout()
        ' Any failure while logging the warning is swallowed, so calling the default ShowAbout
        ' never throws.
        Try
            LsMain.oAgora.Debug.Warning("Developer has not created an about screen yet")
        Catch ex As Exception
            'ignore no about screen
        End Try
    End Sub

    ''' <summary>
    ''' Used to let the user see how this applicaiton works and how to use it.
    ''' </summary>
    Public Overridable Function HelpText() As String
        Try
            Return ""
        Catch ex As Exception
            'Help wasn't available for some reason - such as the help file not being available. Should be handled gracefully.
            'Else just let it slide...
        End Try
        'Check nothing went wrong somewhere else.
        Return ""
    End Function

    ''' <summary>
    ''' Defines if the user can try and close this application, you may wish to turn it off when some other
    ''' feature depends on this feature. No implement is required. Default is for finish to be allowed.
    ''' </summary>
    Public Overridable Function IsFinishAllowed() As Boolean
        ' By default the user may always close this application.
        Return True
    End Function

    ''' <summary>
    ''' Returns true if Console is running on MONO.
    ''' </summary>
    Public Overridable Function IsRunningOnMONO() As Boolean
        ' This passes the runtime check through to the shared host object so subclasses can
        ' override it.
        Return LsMain.oAgora.IsRunningOnMONO()
    End Function


#Region " Objects for Automation Tasks "

    'This section holds routines to allow the console application to automation a scripting system.
    'Currently there is scripted time described taskfile.

    ''' <summary>
    ''' Sent and defines the Console application should
    ''' be used when this application is selected and a create task is requested
    ''' </summary>
    ''' <param name="ConsoleDetail">The detail required to run</param>
    ''' <returns>true if accepted, false if incorrect properties, or not currently focused on an account</returns>
    Public Overridable Function AutomationTaskDetailPass(ByVal ConsoleDetail As AutomationTaskFileForApplications) As Boolean
        ' The default rejects every task detail.
        Return False
    End Function


    ''' <summary>
    ''' Defines if and how this application will act with an automation task.
    ''' Only invoked if detail is accepted
    ''' This is invoked if a console automation task is loaded.
    ''' </summary>
    ''' <returns>Return True if task was actioned and winding down required</returns>
    Public Overridable Function AutomationTaskProcess() As Boolean
        ' False tells the caller that no task was actioned and no winding down is needed.
        Return False
    End Function

#End Region

End Class
