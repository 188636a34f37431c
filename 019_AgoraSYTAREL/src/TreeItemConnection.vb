Imports Agora.Console
Imports Agora.Engine
Imports Agora.Engine.csEngineConstants
Imports Agora.Needle
Imports System.Text

''' <summary>
''' Tree node for one database connection. On first expand it prepares the per-connection
''' objects held in SytarelMain, builds the budget children, menus, toolbar and popup, and restores
''' the saved panel layout. Reset replaces it with a fresh instance.
''' </summary>
Public Class TreeItemConnection
    Inherits TreeItemBase
    Implements IConsoleUpdateable
    ''' <summary>
    ''' Taken from ConsoleApplication.ConnectionMenuStrip in UpdateConsole's uninitialised branch,
    ''' filled by InitialiseMenu, and passed to oConsole.DisplayObjectUpdate. Reset gives this same
    ''' strip to the replacement instance, so its items are built only once per connection.
    ''' </summary>
    Friend ConnectionMenuStrip As MenuStrip
    ''' <summary>
    ''' Filled once by InitialisePopup from the context-menu register. Reset copies the reference to
    ''' the new instance, so the popup built on the first expand stays in use after every reset.
    ''' </summary>
    Friend ConnectionContextMenuStrip As New ContextMenuStrip
    ''' <summary>
    ''' Holds a ucPanelList until the item is initialised and a ucPanelSytarelMain afterwards.
    ''' UpdateConsole and EnsureDisplayIsUpToDate check or cast this type to choose what they do, so
    ''' anything assigned here must be one of those two.
    ''' </summary>
    Friend ConsolePanel As UserControl
    ''' <summary>
    ''' Image list given to EnsureListViewContainsCommands for both the ucPanelList and the icon
    ''' panel of the main panel; Reset passes the same list on.
    ''' </summary>
    Friend PanelImages As New ImageList
    ''' <summary>
    ''' Set only at the very end of a successful Expand. While it is True, Expand returns at once,
    ''' UpdateConsole takes its main-panel path and PersistDefaultValues is allowed to save; the
    ''' only way to run Expand again is the new instance that Reset builds.
    ''' </summary>
    Private _IsInitialised As Boolean 'Is the connection panels initialised
    Private _FentenoProductCode As String
    Private _FentenoCode As String
    ''' <summary>
    ''' Engine-side index of this product's connection. It is part of the client-storage key for the
    ''' saved layout; for example index 2 gives the key wmConnectionDefaults2 under the SYTAREL
    ''' group.
    ''' </summary>
    Private _AlchemyConnectionIndex As Short
    ''' <summary>
    ''' Rebuilt from scratch by LoadConfigurationFile on every InitialiseConnection and then
    ''' corrected by ValidateConfigurationFile, so it always reflects the file plus the database
    ''' records at the last expand.
    ''' </summary>
    Private _FentenoConfiguration As FentenoConfiguration
    ''' <summary>
    ''' Either "MS-SQL" or "ORACLE", chosen from the product's connection engine in
    ''' InitialiseConnection; any other engine makes InitialiseConnection fail before this is set.
    ''' </summary>
    Private _ConfigTableCategory As String
    Private _IsRestoreInProgress As Boolean
    ''' <summary>
    ''' Time of the last rebuild of this item's display, taken from GetDateTime.
    ''' EnsureDisplayIsUpToDate resets the item when the database's LastDisplayChange record is
    ''' later than this, and UpdateConsole repaints when a call changes it.
    ''' </summary>
    Private _LastDisplay As Date
    ''' <summary>
    ''' Zero means the once-off set-up in Prepare, Expand and InitialiseConnection is still to run;
    ''' each successful Expand adds one. Reset copies it to the new instance, which is what keeps
    ''' those blocks from running twice for one connection.
    ''' </summary>
    Public ExpandCount As Long
    ''' <summary>
    ''' Stored in the main panel's Tag. UpdateConsole compares it with oConsole.PanelTagGet to tell
    ''' whether the console is showing this item's panel; a mismatch forces the panel contents to be
    ''' redrawn.
    ''' </summary>
    Private _SyncObject As Object = New Object
    ''' <summary>
    ''' Set by Reset; ConsoleUpdate then builds a fresh ucPanelSytarelMain and clears it.
    ''' </summary>
    Public IsForceMenuRebuild As Boolean
    ''' <summary>
    ''' Number of splitter distances written by PersistDefaultValues; it matches the three slots of
    ''' _DefaultSplitterDistance and the three SplitContainers of the main panel.
    ''' </summary>
    Private Const _DefaultSplitterCount As Integer = 3
    ''' <summary>
    ''' Raised while code itself moves splitters or resizes columns. The SplitterMoved and
    ''' ColumnWidthChanged handlers return early while it is True, so programmatic layout changes
    ''' are never stored as the user's choice.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean
    ''' <summary>
    ''' Adjustment-workbook commands supplied by the active GEM module, read once in
    ''' InitialiseConnection and never Nothing after that. Their count decides whether
    ''' InitialiseContextMenuRegister registers adjustment items and whether InitialisePopup builds
    ''' the adjustment submenu.
    ''' </summary>
    Private _GemAdjustmentWorkbookCommands As List(Of Command)
    Public IsIgnoreFilterPrompting As Boolean
    ''' <summary>
    ''' Commands the active GEM module wants on the main panel, read once in Expand.
    ''' GemMainPanelSecurityApply lets the module set their Visible flags and copies each flag to
    ''' the wrapper at the same position in _GemMainPanelCommandRegister.
    ''' </summary>
    Private _GemMainPanelCommands As List(Of Command)
    ''' <summary>
    ''' One CommandMainPanelCommandHandler per entry of _GemMainPanelCommands, in the same order and
    ''' count; these wrappers are what Commands holds and the icon panel shows.
    ''' </summary>
    Private _GemMainPanelCommandRegister As List(Of Command)
    ''' <summary>
    ''' Raised only for the duration of PrepareForImport. It makes InitialiseConnection rebuild the
    ''' table handlers even when ExpandCount is no longer zero.
    ''' </summary>
    Private _IsImportInProgress As Boolean
    Public DatabaseSchemaName As String = ""

    Public ReadOnly Property ProjectDisplayName As String
        Get
            Return SytarelMain.ProjectDisplayName
        End Get
    End Property

    ''' <summary>
    ''' Group name under which PersistDefaultValues and RestoreDefaultValues keep the layout string
    ''' in client storage.
    ''' </summary>
    Public ReadOnly Property ProjectClientGroup As String
        Get
            Return "SYTAREL"
        End Get
    End Property

    Public Property IsRestoreInProgress As Boolean
        Get
            Return _IsRestoreInProgress
        End Get
        Set(ByVal Value As Boolean)
            _IsRestoreInProgress = Value
        End Set
    End Property

    ''' <summary>
    ''' This and the other SytarelMain-backed properties are Nothing until the once-off steps of the
    ''' first expand have filled them for this ConnectionIndex.
    ''' </summary>
    Public ReadOnly Property Database As DatabaseHandlerEnvironment
        Get
            Return SytarelMain.Database(ConnectionIndex)
        End Get
    End Property
    Public ReadOnly Property FormControllers As FormControllerHelper
        Get
            Return SytarelMain.FormControllers(ConnectionIndex)
        End Get
    End Property
    Public ReadOnly Property DtoSuperField As csDtoFieldList
        Get
            Return SytarelMain.DtoSuperField(ConnectionIndex)
        End Get
    End Property
    Public ReadOnly Property FentenoProductCode As String
        Get
            Return _FentenoProductCode
        End Get
    End Property
    Public ReadOnly Property FentenoCode As String
        Get
            Return _FentenoCode
        End Get
    End Property
    Public ReadOnly Property AlchemyConnectionIndex As Short
        Get
            Return _AlchemyConnectionIndex
        End Get
    End Property
    Public ReadOnly Property FentenoConfiguration As FentenoConfiguration
        Get
            Return _FentenoConfiguration
        End Get
    End Property
    Public ReadOnly Property GEM As SytarelExtensionModuleFacade
        Get
            Return SytarelMain.GEM(ConnectionIndex)
        End Get
    End Property
    Public ReadOnly Property ConfigTableCategory As String
        Get
            Return _ConfigTableCategory
        End Get
    End Property
    ''' <summary>
    ''' The ADODB connection held in SytarelMain for this ConnectionIndex. Reset runs its rebuild
    ''' inside a transaction on it, and GetDateTime asks oAgora.Fenteno for the time through it.
    ''' </summary>
    Public ReadOnly Property [Object] As ADODB.Connection
        Get
            Return SytarelMain.ConnectionObject(ConnectionIndex)
        End Get
    End Property
    ''' <summary>
    ''' Created once, on the first InitialiseConnection, with FileCloseDetected and
    ''' FileUpdateDetected attached. Reset passes the same monitor to the new instance, so those
    ''' handlers stay bound to the instance that created it.
    ''' </summary>
    Private _FileMonitor As FileMonitor
    Public ReadOnly Property FileMonitor As FileMonitor
        Get
            Return _FileMonitor
        End Get
    End Property
    ''' <summary>
    ''' Linear search of Commands by ID; the first command whose ID matches is returned, and Nothing
    ''' when none does.
    ''' </summary>
    Public Function FindCommand(ByVal Id As String) As Command
        For a As Integer = 0 To Me.Commands.Count - 1
            If Me.Commands.Item(a).ID = Id Then Return Commands.Item(a)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Sets up the closed placeholder node. It looks the product up, records its codes and engine
    ''' index, and adds a Connect command plus one placeholder budget child that Expand later
    ''' removes as child 0.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal FentenoProductCode As String, ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "", TreeItemStyle.Connection)

        Dim myBudget As VbmBudgetItem
        Dim myProduct As csDtoProductItem

        Me.Text = Text
        ' The -1 indexes clear the other icon slots so that only the closed-connection icon shows;
        ' Expand swaps it for the open icon.
        Icon.IconIndexNoChildren = -1
        Icon.IconIndexExpanded = -1
        Icon.IconIndexExpandedNot = -1
        Icon.IconIndexLeft = {SytarelMain.ConsoleTreeItemIconIndex.ConnectionClosed}

        _FentenoProductCode = FentenoProductCode
        ' When the product can't be found the constructor stops here: the item then has no Connect
        ' command and no placeholder child, and FentenoCode and the engine index keep their
        ' defaults.
        myProduct = oAgora.Fenteno.ProductGet(FentenoProductCode, True, False, True, False)
        If myProduct Is Nothing Then Exit Sub

        _FentenoCode = myProduct.FentenoCode

        _AlchemyConnectionIndex = oAgora.Direct.LocalClient.Engine.Connection.GetIndexByProduct(FentenoProductCode)

        ' Before the first expand this is the only command, and UpdateConsole's uninitialised
        ' branch shows it in the ucPanelList. Expand clears Commands when it builds the full list,
        ' so it disappears after the first expand.
        Me.Commands.Add(New CommandConnectionConnect(ConnectionIndex))

        'Do the dummy budget
        myBudget = New VbmBudgetItem
        myBudget.Name = "..."
        ' Placeholder child with an empty GUID. Expand removes it by taking child 0 before it
        ' lists the real budgets, so it must stay the first and only child until then.
        Me.ChildAdd(New TreeItemBudget("", ConnectionIndex))

        Me.IsExpanded = False
    End Sub
    ''' <summary>
    ''' Saves the layout, closes this connection's forms and finishes the GEM, in that order. All
    ''' three share one Try that swallows errors, so a failure in an earlier step skips the later
    ''' ones silently.
    ''' </summary>
    Public Sub Finish()
        Try
            ' Runs first while the panel, layout arrays and expanded nodes still exist;
            ' PersistDefaultValues does nothing if the item was never initialised.
            PersistDefaultValues()
            Me.FormControllers.CloseAll(Nothing)
            Me.GEM.Finish()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Per-connection filter created in Prepare. Besides CurrentUser and Evaluate,
    ''' SynchroniseChildrenFromDatabase calls its default member with a budget GUID to decide
    ''' whether that budget is listed.
    ''' </summary>
    Public ReadOnly Property Filter As Filter
        Get
            Return SytarelMain.Filter(Me.ConnectionIndex)
        End Get
    End Property
    ''' <summary>
    ''' The menu, toolbar and popup each get their own combo box over the same list;
    ''' SynchroniseFilterBasic keeps the three in step.
    ''' </summary>
    Private ReadOnly Property FilterComboMenu As ConsoleMenuBarItemComboBox
        Get
            Return SytarelMain.FilterComboMenu(Me.ConnectionIndex)
        End Get
    End Property
    Private ReadOnly Property FilterComboToolbar As ConsoleMenuBarItemComboBox
        Get
            Return SytarelMain.FilterComboToolbar(Me.ConnectionIndex)
        End Get
    End Property
    Private ReadOnly Property FilterComboPopup As ConsoleMenuBarItemComboBox
        Get
            Return SytarelMain.FilterComboPopup(Me.ConnectionIndex)
        End Get
    End Property
    ''' <summary>
    ''' Redraws the console for this node. Before the first expand it shows the ucPanelList with the
    ''' current commands; afterwards it builds or reuses a ucPanelSytarelMain, makes sure the
    ''' display is current, fills the detail lists and repaints only when the display time or the
    ''' shown panel changed. Any pass that repainted then hands menu, toolbar and panel to the
    ''' console and reapplies the stored layout.
    ''' </summary>
    Public Overrides Sub UpdateConsole()
        Dim myPanel As ucPanelSytarelMain = Nothing
        Dim blnIsUpdated As Boolean

        Dim myDisplayTitleText As String
        Dim myDisplayUserText As String

        oAgora.Debug.Log(LS_DEBUG_TYPE.IS_STATS, "Start", "IsInitialised=" & _IsInitialised.ToString, _
                                                            "ExpandCount=" & Me.ExpandCount.ToString, _
                                                            "IsForceMenuRebuild=" & Me.IsForceMenuRebuild.ToString)

        Try
            'INITIALISATION
            If Not _IsInitialised Then
                ' Before the first expand the console shows the plain list panel; its commands are
                ' normally just the Connect command from the constructor.
                If Me.ConsolePanel Is Nothing Then Me.ConsolePanel = New ucPanelList
                ' The window is locked while the list view is filled and unlocked right after, so
                ' the user sees a single redraw.
                oNeedle.WindowManager.WindowLock(Me.ConsolePanel)
                CType(Me.ConsolePanel, ucPanelList).EnsureListViewContainsCommands(Me.Commands, Me.PanelImages)
                oNeedle.WindowManager.WindowUnlock(Me.ConsolePanel)
                Me.ConnectionMenuStrip = ConsoleApplication.ConnectionMenuStrip

                ' Marks that the general update below must run, so the console receives the menu
                ' strip and panel on this first pass too.
                blnIsUpdated = True
            Else
                'RESETABLE FIELDS
                If Not TypeOf Me.ConsolePanel Is ucPanelSytarelMain Or Me.IsForceMenuRebuild Then 'this.ConsolePanel is empty
                    myPanel = New ucPanelSytarelMain

                    'The new panel assignment sequence resets our ptr to the 
                    'console panel and therefore needs reassignment when added
                    oAgora.Direct.Culture.TransWindowsControls(myPanel.Controls)

                    'SplitterDistance segmentation fault fails when assigning it by reference to a system splitter.
                    'The only way around it that i can see is to trap the error and set the defaults.  Because
                    'the VB team did not make the default variables available to the public, we access them
                    'from ucPanelSytarel manually by setting them in the designer - the default is sure to be there
                    'if the error is generated.
                    Try
                        ' The stored distances come from RestoreDefaultValues or from the arrays
                        ' Reset copied over; when assigning them throws, the catch takes the
                        ' designer's values back into the array instead.
                        myPanel.spcMain.SplitterDistance = Me._DefaultSplitterDistance(0)
                        myPanel.spcBottomLeft.SplitterDistance = Me._DefaultSplitterDistance(1)
                        myPanel.spcBottomRight.SplitterDistance = Me._DefaultSplitterDistance(2) ' Define the SplitterDistances
                    Catch
                        Me._DefaultSplitterDistance(0) = myPanel.spcMain.SplitterDistance
                        Me._DefaultSplitterDistance(1) = myPanel.spcBottomLeft.SplitterDistance
                        Me._DefaultSplitterDistance(2) = myPanel.spcBottomRight.SplitterDistance
                    End Try
                    ' The handlers are attached only after the initial distances are set, so those
                    ' assignments are not recorded; from here on, user moves update the layout
                    ' arrays that PersistDefaultValues saves.
                    AddHandler myPanel.spcMain.SplitterMoved, AddressOf myMainSplitterMoved
                    AddHandler myPanel.spcBottomLeft.SplitterMoved, AddressOf myLeftSplitterMoved
                    AddHandler myPanel.spcBottomRight.SplitterMoved, AddressOf myRightSplitterMoved

                    AddHandler myPanel.lvInformation.ColumnWidthChanged, AddressOf myInformationColumnWidthChanged
                    AddHandler myPanel.lvAudit.ColumnWidthChanged, AddressOf myAuditingColumnWidthChanged
                    AddHandler myPanel.ucNotes.fps.ColumnWidthChanged, AddressOf myNotesColumnWidthChanged

                    ' The notes editor is bound to this connection before the panel becomes
                    ' ConsolePanel.
                    myPanel.ucNotes.Initialise(Me.ConnectionIndex)
                    Me.ConsolePanel = myPanel
                    ' The forced rebuild requested by Reset has now happened, so the flag is
                    ' cleared to stop every later call from building another panel.
                    Me.IsForceMenuRebuild = False
                Else ' Panel exists, just update what is required
                    myPanel = CType(Me.ConsolePanel, ucPanelSytarelMain)
                End If

                'Force the object updaters (control by control)
                _ConsolePanelInformation = myPanel.lvInformation
                ' These fields always point at the controls of the panel currently in use; the
                ' general update below and ConsoleUpdateSelectedObjectDetails write through them,
                ' and Reset copies them to the new instance.
                _ConsolePanelNotes = myPanel.ucNotes
                _ConsolePanelAuditReport = myPanel.lvAudit

                'NON-RESETABLE FIELDS
                myPanel.Tag = _SyncObject
                ' The icon panel ignores its own events until the Finally at the end of this
                ' method, so refilling it can't trigger commands.
                myPanel.IconPanel.IsIgnoreEvents = True

                Try
                    ' The notes editor gets the selected workbook only when the selected tree item
                    ' is a TreeItemFileWorkbook; any other selection makes the cast throw and
                    ' leaves it with no workbook.
                    myPanel.ucNotes.Workbook = CType(oConsole.GetSelectedNode.ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                Catch
                    myPanel.ucNotes.Workbook = Nothing
                End Try

                ' Remembers the display time so a Reset inside EnsureDisplayIsUpToDate, which sets
                ' a new _LastDisplay, can be detected below.
                Dim myBefore As Date = _LastDisplay

                ' Returns False when system messages are pending; the method then stops before
                ' touching the panel, although the Finally still re-enables the icon panel.
                If Not EnsureDisplayIsUpToDate() Then
                    oAgora.Debug.Log(LS_DEBUG_TYPE.IS_ERROR, "EnsureDisplayIsUpToDate failure")
                    Exit Sub
                End If
                ' Detail lists and the selection-dependent menu items are refreshed on every
                ' initialised pass, even when the panel itself is not repainted.
                ConsoleUpdateSelectedObjectDetails()
                Me.MenuSystemSelectionUpdate()

                ' Repaints only when needed. Example: if EnsureDisplayIsUpToDate found a newer
                ' LastDisplayChange and reset the item, _LastDisplay now differs from myBefore; if
                ' the console shows another node's panel, its tag is not this item's _SyncObject.
                ' Either case redraws; when neither holds, the redraw is skipped.
                If myBefore <> _LastDisplay Or oConsole.PanelTagGet IsNot myPanel.Tag Then
                    'Update display contents
                    Try
                        ' Events are ignored while the panel is refilled, and the Finally clears
                        ' the flag even when a step fails.
                        _IsIgnoreEvents = True
                        oNeedle.WindowManager.WindowLock(Me.ConsolePanel)

                        'Update the panel.
                        myPanel.IconPanel.EnsureListViewContainsCommands(Me.Commands, Me.PanelImages)

                        ' The header shows the connection's text on the left and the filter's
                        ' current user on the right, both with translated labels.
                        myDisplayTitleText = oAgora.Translate("@MENU_CONNECT") & " : " & Me.Text
                        myDisplayUserText = oAgora.Translate("@USER") & " : " & Me.Filter.CurrentUser.GetDisplayName
                        myPanel.lblHeaderLeft.Text = myDisplayTitleText
                        myPanel.lblHeaderRight.Text = myDisplayUserText
                        myPanel.Refresh()

                        oNeedle.WindowManager.WindowUnlock(Me.ConsolePanel)

                        ' Marks that the general update below must hand the panel and layout to
                        ' the console again.
                        blnIsUpdated = True
                        ConsoleApplication.WorkbookSaveManager.Clear()
                        oAgora.Debug.Log(LS_DEBUG_TYPE.IS_STATS, "Count of items", ConsoleApplication.WorkbookSaveManager.Count.ToString)
                    Finally
                        _IsIgnoreEvents = False
                    End Try
                End If
            End If

            'UPDATE DEBUG
            oAgora.Debug.Log(LS_DEBUG_TYPE.IS_STATS, "IsUpdated=" & blnIsUpdated.ToString)

            'GENERAL UPDATE FOR BOTH STATES
            If blnIsUpdated Then
                'Self bless controls
                Try
                    ' Hands menu strip, this connection's toolbar and panel to the console, then
                    ' reapplies the remembered splitter distances with events ignored so the
                    ' handlers don't store these values back.
                    _IsIgnoreEvents = True
                    'Update the main CMS panel.
                    oConsole.DisplayObjectUpdate _
                            (Me.ConnectionMenuStrip, _
                            SytarelMain.ConnectionToolStrip(Me.ConnectionIndex), _
                            Me.ConsolePanel, _
                            Nothing)

                    'Try and resolve other choices if something fails durign rendering
                    myPanel.spcMain.SplitterDistance = _DefaultSplitterDistance(0)
                    myPanel.spcBottomLeft.SplitterDistance = _DefaultSplitterDistance(1)
                    myPanel.spcBottomRight.SplitterDistance = _DefaultSplitterDistance(2)


                    ' Column widths are reapplied from the layout arrays: one information column,
                    ' three audit columns and one notes column, matching the counts
                    ' PersistDefaultValues writes.
                    _ConsolePanelInformation.Columns(0).Width = _DefaultInformationColumnWidths(0)


                    _ConsolePanelAuditReport.Columns(0).Width = _DefaultAuditColumnWidths(0)
                    _ConsolePanelAuditReport.Columns(1).Width = _DefaultAuditColumnWidths(1)
                    _ConsolePanelAuditReport.Columns(2).Width = _DefaultAuditColumnWidths(2)

                    _ConsolePanelNotes.Columns(0).Width = _DefaultNotesColumnWidths(0)
                    ' Called after the notes width is set, as the Spread width handler also does
                    ' after every change.
                    _ConsolePanelNotes.ColumnFix()

                Catch ex As Exception
                    oAgora.Debug.Log(LS_DEBUG_TYPE.IS_WARNING, "Error during update", ex.Message)

                Finally
                    _IsIgnoreEvents = False
                End Try
            End If

            'NON-PERSISTABLE FIELDS
            If Not CutConsoleTreeItem Is Nothing Then CType(CutConsoleTreeItem.Extender, TreeNode).ForeColor = Color.Gray
        Catch ex As Exception
            ' Any failure outside the inner Try blocks ends up here, is logged and reported as a
            ' diagnostic, and leaves the display as it was.
            oAgora.Debug.Log(LS_DEBUG_TYPE.IS_WARNING, "Main catch all", ex.Message)
            oNeedle.Debug.Diagnostic(ex.Message)
        Finally
            ' The icon panel was muted early in this method; the Finally makes sure it listens to
            ' events again on every exit path, including the early Exit Sub.
            If myPanel IsNot Nothing Then myPanel.IconPanel.IsIgnoreEvents = False
            oAgora.Debug.Log(LS_DEBUG_TYPE.IS_STATS, "End")
        End Try

    End Sub
    ''' <summary>
    ''' Runs Prepare with the import flag raised, so InitialiseConnection rebuilds the table
    ''' handlers even on a connection that has been expanded before. The flag is lowered again after
    ''' Prepare returns.
    ''' </summary>
    Public Function PrepareForImport() As Boolean
        _IsImportInProgress = True
        PrepareForImport = Prepare()
        _IsImportInProgress = False
    End Function
    ''' <summary>
    ''' Runs the non-visual set-up of an expand. On the first expand it creates this connection's
    ''' filter combos, filter, database handler and form controllers in SytarelMain and loads the
    ''' super-field list; on every expand it then runs InitialiseConnection and turns its status
    ''' into True or False.
    ''' </summary>
    Private Function Prepare() As Boolean

        'ONCE-OFF ITEMS
        If Me.ExpandCount = 0 Then
            oAgora.Debug.Log("ConnectionTreeItem", "Once off Initialisation Start")
            ' Three combos, each with its own CommandFilterComboBoxDetail and an empty list;
            ' SynchroniseFilterBasic later gives all three the same list.
            SytarelMain.FilterComboMenu(Me.ConnectionIndex) = New ConsoleMenuBarItemComboBox(New CommandFilterComboBoxDetail(Me.ConnectionIndex), New List(Of String))
            SytarelMain.FilterComboToolbar(Me.ConnectionIndex) = New ConsoleMenuBarItemComboBox(New CommandFilterComboBoxDetail(Me.ConnectionIndex), New List(Of String))
            SytarelMain.FilterComboPopup(Me.ConnectionIndex) = New ConsoleMenuBarItemComboBox(New CommandFilterComboBoxDetail(Me.ConnectionIndex), New List(Of String))

            ' The slot is cleared before the new Filter is stored; Initialise then binds the
            ' filter to the signed-in SytarelMain.User.
            SytarelMain.Filter(Me.ConnectionIndex) = Nothing
            SytarelMain.Filter(Me.ConnectionIndex) = New Filter(Me.ConnectionIndex)
            SytarelMain.Filter(Me.ConnectionIndex).Initialise(SytarelMain.User)

            'Create the handlers
            SytarelMain.Database(Me.ConnectionIndex) = New DatabaseHandlerEnvironment(Me.ConnectionIndex)

            'FORMS
            SytarelMain.FormControllers(Me.ConnectionIndex) = New FormControllerHelper(Me.ConnectionIndex)

            'Load the user fields
            'Get the database handler systems (Connection must be open)
            If oAgora.Fenteno.ProductFind(_FentenoProductCode) = False Then
                ' Returning here leaves ExpandCount at 0, so the next expand repeats the
                ' once-off block and replaces the SytarelMain entries already created.
                Prepare = False
                Exit Function
            End If
            ' Super fields are loaded only after the product lookup succeeds, as the first-expand
            ' check above requires.
            SytarelMain.DtoSuperField(Me.ConnectionIndex) = oAgora.Fenteno.SuperFieldGet(FentenoProductCode)

            oAgora.Debug.Log("ConnectionTreeItem", "Once off Initialisation End")
        End If

        'CREATE RECORDSET AND POPULATE MENUS
        Select Case InitialiseConnection()
            ' Failed makes the caller's Expand return False but allows a later retry;
            ' CriticalError also raises _IsCriticalErrorOccurred, which blocks every later Expand
            ' of this instance.
            Case SytarelReturnStatus.Failed
                Return False
            Case SytarelReturnStatus.CriticalError
                _IsCriticalErrorOccurred = True
                Prepare = False
                Exit Function

            Case SytarelReturnStatus.Succeeded
                'Ok - continue processing

        End Select

        'all ok
        Return True
    End Function


    ''' <summary>
    ''' Raised by Prepare when InitialiseConnection reports a critical error. Nothing in this class
    ''' lowers it, so every later Expand of this instance shows the translated error message and
    ''' returns False.
    ''' </summary>
    Private _IsCriticalErrorOccurred As Boolean = False
    ''' <summary>
    ''' Opens the connection node. After the critical-error and already-initialised checks it runs
    ''' Prepare, evaluates the filter on the first expand, swaps the placeholder child for the real
    ''' budgets, builds Commands on the first expand, applies GEM panel security, switches to the
    ''' open icon and marks the item initialised. Reset calls it on the fresh instance with the
    ''' saved expanded GUIDs.
    ''' </summary>
    Public Overrides Function Expand(ByRef IsRefreshRequired As Boolean, ByVal ExpandedGuids() As String) As Boolean
        Dim c As Command
        Dim myCommandRegister As Hashtable
        Dim i As Integer

        If _IsCriticalErrorOccurred Then
            SafeMessage(oAgora.Translate("@CRIT_ERR_OCC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
            Return False
        End If

        'If we are already expanded, then do nothing else.
        If _IsInitialised Then Return True

        oAgora.Debug.Log("ConnectionTreeItem", "Expand Start")

        ' A False from Prepare leaves _IsInitialised unset and ExpandCount unchanged, so the next
        ' Expand retries.
        If Not Prepare() Then Return False

        'ON THE 1ST EXPAND WE ALSO NEED TO EVALUATE THE TRIGGER (WHICH NORMALLY OCCURS ON CRITERIA)
        If Me.ExpandCount = 0 Then
            ' Later expands skip this, as the filter is then evaluated elsewhere, for example
            ' before EnsureDisplayIsUpToDate calls Reset.
            Me.Filter.Evaluate()
        End If

        'Destroy the dummy children.
        Me.ChildRemove(Me.ChildGet(0))

        'If necessary, restore the default Expand/collapse configuration.
        If ExpandedGuids Is Nothing Then
            ' With no GUIDs from the caller, RestoreDefaultValues fills ExpandedGuids through its
            ' ByRef parameter from client storage; the list then goes to
            ' SynchroniseChildrenFromDatabase, which shows the no-budget message only on the first
            ' expand.
            oAgora.Debug.Log("ConnectionTreeItem", "Restoring default tree expand")
            Me.RestoreDefaultValues(ExpandedGuids)
        End If

        'Repopulate children inc. restoring the previous expand/collapse configuration.
        Me.SynchroniseChildrenFromDatabase(Me.ExpandCount = 0, ExpandedGuids)

        'If necessary, set up the commands and menus
        If Me.ExpandCount = 0 Then
            Try
                ' Clearing drops the Connect command from the constructor. The keys must match
                ' those registered in InitialiseMenuRegisters; a missing key yields Nothing from
                ' the Hashtable and Nothing is added to the list.
                Me.Commands.Clear()
                myCommandRegister = SytarelMain.CommandRegister(Me.ConnectionIndex)
                Me.Commands.Add(myCommandRegister("SytarelManageContacts"))
                Me.Commands.Add(myCommandRegister("SytarelManageProfiles"))
                Me.Commands.Add(myCommandRegister("SytarelManageBudgets"))
                Me.Commands.Add(myCommandRegister("SytarelManageBudgetGroups"))
                Me.Commands.Add(myCommandRegister("SytarelManageWorkbooks"))
                Me.Commands.Add(myCommandRegister("SytarelManageWorkbookTemplates"))
                Me.Commands.Add(myCommandRegister("SytarelManageUserDefinedFields"))
                Me.Commands.Add(myCommandRegister("SytarelManageStoredFiles"))
                Me.Commands.Add(myCommandRegister("SytarelManageWorkbookStatus"))
                Me.Commands.Add(myCommandRegister("SytarelValidateWorkbooks"))
                Me.Commands.Add(myCommandRegister("SytarelTransferWorkbooks"))

                Me.Commands.Add(myCommandRegister("SytarelDispatchToFileSystem.Panel"))
                Me.Commands.Add(myCommandRegister("SytarelDispatchViaEmail.Panel"))
                Me.Commands.Add(myCommandRegister("SytarelReceiveFromFileSystem"))
                Me.Commands.Add(myCommandRegister("SytarelReminder.Panel"))

                Me.Commands.Add(myCommandRegister("SytarelBackup.Panel"))
                Me.Commands.Add(myCommandRegister("SytarelRestore.Panel"))

                Me.Commands.Add(myCommandRegister("SytarelManageUsers"))
                Me.Commands.Add(myCommandRegister("SytarelManageBudgetUsers"))
                Me.Commands.Add(myCommandRegister("SytarelReportSecurity"))
                Me.Commands.Add(myCommandRegister("SytarelFilterBasic"))

                Me.Commands.Add(myCommandRegister("SytarelWorkbookUtilities"))

                'DEBUG LINES BEING ADDED HERE
                If oNeedle.Debug.DeveloperFile.IsDebugMode Then
                    ' Hashtable.Add throws on a key that already exists, so these debug commands
                    ' may only be registered once per register; that holds because this block runs
                    ' only while ExpandCount is zero.
                    myCommandRegister.Add("DebugImportTransferFile", New CommandImportTransferFile(Me.ConnectionIndex))
                    Me.Commands.Add(myCommandRegister("DebugImportTransferFile"))

                    myCommandRegister.Add("DebugTreeReset", New CommandDebugTreeReset(Me.ConnectionIndex))
                    Me.Commands.Add(myCommandRegister("DebugTreeReset"))

                    myCommandRegister.Add("DebugSynchronisationRecordWrite", New CommandDebugSynchroniseRecordWrite(Me.ConnectionIndex))
                    Me.Commands.Add(myCommandRegister("DebugSynchronisationRecordWrite"))

                    myCommandRegister.Add("DebugMain", New CommandDebug(Me.ConnectionIndex))
                    Me.Commands.Add(myCommandRegister("DebugMain"))
                End If

                'Module enhancements    
                _GemMainPanelCommands = Me.GEM.Active.MainPanelCommandsGet
                _GemMainPanelCommandRegister = New List(Of Command)
                For i = 0 To _GemMainPanelCommands.Count - 1
                    c = New CommandMainPanelCommandHandler(Me.ConnectionIndex, _GemMainPanelCommands.Item(i))

                    _GemMainPanelCommandRegister.Add(c)

                Next
                Me.Commands.AddRange(_GemMainPanelCommandRegister)



                ' Sorting happens once, after built-in, debug and GEM commands are all in the
                ' list; any failure while building returns False before _IsInitialised is set.
                Me.CommandSort()

            Catch ex As Exception
                oAgora.Debug.Warning("Error building menu system", ex.Message)
                Return False
            End Try
        End If

        'Get the config terms
        Me.GemMainPanelSecurityApply()

        'IF THE SYNCHRONISATION RECORD CHANGES THEN A REFRESH IS REQUIRED
        Me.Icon.IconIndexNoChildren = -1
        ' The closed icon from the constructor is replaced by the open one and the node redrawn.
        Me.Icon.IconIndexExpanded = -1
        Me.Icon.IconIndexExpandedNot = -1
        Me.Icon.IconIndexLeft = {SytarelMain.ConsoleTreeItemIconIndex.ConnectionOpen}
        Me.RefreshIcon()

        ' These steps mark success and must come last: a failure above leaves the item
        ' uninitialised so that Expand can be retried.
        Me._IsInitialised = True
        Me.ExpandCount = Me.ExpandCount + 1
        Me.IsExpanded = True
        _LastDisplay = Me.GetDateTime
        ' Tells the caller that the tree must be refreshed to show the new children.
        IsRefreshRequired = True
        oAgora.Debug.Log("ConnectionTreeItem", "Expand End")
        Return True
    End Function
    ''' <summary>
    ''' Collects the GUIDs of expanded budget children in tree order, each followed by whatever that
    ''' budget's own GetExpandedChildrenGuids returns. Example: children A expanded, B collapsed, C
    ''' expanded give A, A's list, C, C's list. With none expanded it returns a one-element array
    ''' holding Nothing rather than Nothing itself, so callers never get Nothing back.
    ''' </summary>
    Private Function GetExpandedChildrenGuids() As String()
        Dim myBudget As TreeItemBudget
        Dim myProducts() As String = Nothing
        Dim myNodes() As String
        Dim a As Integer

        'Do the expansion by recursing the current children with expanded items
        For a = 0 To ChildCount() - 1
            ' Every child is assumed to be a TreeItemBudget, as SynchroniseChildrenFromDatabase
            ' adds only budgets.
            myBudget = Me.ChildGet(a)
            ' Children without a tree node (Extender) are skipped, because their expanded state
            ' can't be read.
            If Not myBudget.Extender Is Nothing Then
                If myBudget.Extender.IsExpanded Then
                    If myProducts Is Nothing Then
                        ReDim myProducts(0)
                    Else
                        ' The array grows by one slot per expanded budget; ReDim Preserve keeps
                        ' the GUIDs gathered so far.
                        ReDim Preserve myProducts(myProducts.Length)
                    End If
                    myProducts(myProducts.Length - 1) = myBudget.Guid

                    myNodes = myBudget.GetExpandedChildrenGuids()
                    ' The budget's own expanded descendants are appended right after its GUID.
                    myProducts = SytarelMain.oNeedle.ObjectTool.AppendArray(myProducts, myNodes)
                End If
            End If
        Next

        'Pass uninitialised array back
        If myProducts Is Nothing Then ReDim myProducts(0)
        Return myProducts
    End Function

    ''' <summary>
    ''' Rebuilds the budget children from the database and re-expands those whose GUID is in the
    ''' given list, or in the current expanded set when no list is passed. Only budgets from the
    ''' secure list that the filter accepts are added, and _LastDisplay is reset at the end.
    ''' </summary>
    Public Sub SynchroniseChildrenFromDatabase(Optional ByVal IsShowMessage As Boolean = False, Optional ByVal ExpandedGuids() As String = Nothing)
        Dim ParentGuids() As String
        Dim myBudgets As List(Of VbmBudgetItem)
        Dim IsForceExpand As Boolean
        Dim myBudget As TreeItemBudget
        Dim a As Integer

        oAgora.Debug.Log("Connection SynchroniseChildrenFromDatabase", "Start")
        oConsole.StatusForm.Message = oAgora.Translate("@DISPLAY_UPDATE")
        oConsole.StatusForm.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Budget Management", IconManager.IconStyle.Icon16x16)

        If ExpandedGuids Is Nothing Then
            ' The current expanded set must be read before ChildClear below, since clearing
            ' removes the nodes it is read from.
            ParentGuids = Me.GetExpandedChildrenGuids()
        Else
            ParentGuids = ExpandedGuids
        End If

        ' Array.BinarySearch below needs a sorted array; the sort works in place on the caller's
        ' array when one was passed.
        If ParentGuids IsNot Nothing Then Array.Sort(ParentGuids)

        ' All existing children, including the placeholder if still present, are removed before
        ' the list is rebuilt.
        ChildClear()
        ' The secure list holds only the budgets the current user may see, so the filter below
        ' narrows an already restricted set.
        myBudgets = Me.Database.TableHandlers.Budget.FindListSecureForDisplay()

        If myBudgets.Count = 0 Then
            ' Expand passes True only on the first expand, so the message about a connection
            ' without budgets appears once.
            If IsShowMessage Then SafeMessage(oAgora.Translate("@BUDGET_NOCONN", Me.Text), "", MessageBoxButtons.OK, MessageBoxIcon.Information, Nothing)
        Else
            For a = 0 To myBudgets.Count - 1
                myBudget = New TreeItemBudget(myBudgets.Item(a).Guid, Me.ConnectionIndex)

                ' The flag starts True so only the filter's verdict for this budget's GUID decides
                ' whether it is listed.
                IsForceExpand = True
                If IsForceExpand Then IsForceExpand = Me.Filter(myBudget.Guid)

                If IsForceExpand Then
                    ChildAdd(myBudget)
                    If Not ParentGuids Is Nothing Then
                        ' BinarySearch returns a non-negative index only for an exact match. The
                        ' whole list goes to the child's Expand so groups and workbooks further
                        ' down can find their own GUIDs in it.
                        If Array.BinarySearch(ParentGuids, myBudget.Guid) >= 0 Then
                            'Expand if it is currently in the expanded list.
                            'Primary Child.
                            myBudget.Expand(False, ParentGuids)
                        End If
                    End If
                End If

            Next
        End If

        'Reset the timer to swallow events triggered by the actions done in this method.
        _LastDisplay = Me.GetDateTime

        ' Closes the status form opened at the start of this method with the display-update
        ' message.
        oConsole.StatusForm.Close()
        oAgora.Debug.Log("Connection SynchroniseChildrenFromDatabase", "End")
    End Sub


    ''' <summary>
    ''' Runs on every expand, before the node opens. It checks the engine type, the tables and the
    ''' schema version, reloads and validates the configuration and applies menu security; on the
    ''' first expand (and the table handlers also during import) it builds the table handlers, the
    ''' GEM, the command registers, menus, toolbar, popup and file monitor, in an order where each
    ''' step finds what the earlier ones stored.
    ''' </summary>
    Private Function InitialiseConnection() As SytarelReturnStatus
        Dim Result As SytarelReturnStatus
        Dim myErrorMessage As String

        'GET THE CONNECTION AND CONFIRM THAT IT IS OPEN
        oAgora.Direct.LocalClient.Alchemy.Product.Find(_FentenoProductCode)
        ' Product.Find selects the product before its engine is read; only MS-SQL and Oracle get a
        ' config category, any other engine ends with Failed.
        Select Case oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine()
            Case LS_CONNECTION.IS_MSSQL
                _ConfigTableCategory = "MS-SQL"

            Case LS_CONNECTION.IS_ORACLE
                _ConfigTableCategory = "ORACLE"

            Case Else
                oAgora.Debug.Warning("Unhandled database type", oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine().ToString)
                Return SytarelReturnStatus.Failed

        End Select

        myErrorMessage = ""
        ' EnsureTablesExist can fill myErrorMessage. A critical result disconnects the node with
        ' that message, or with the translated damaged-database text when it stays empty.
        Result = Me.Database.EnsureTablesExist(myErrorMessage)
        Select Case Result
            Case SytarelReturnStatus.Failed
                Return SytarelReturnStatus.Failed

            Case SytarelReturnStatus.CriticalError
                If myErrorMessage = "" Then
                    Disconnect(oAgora.Translate("@DAWA_DAMAGED"))
                Else
                    Disconnect(myErrorMessage)
                End If
                Return SytarelReturnStatus.CriticalError

            Case SytarelReturnStatus.Succeeded
                'OK - CONTINUE PROCESSING

        End Select

        'First run, create the table handlers (optionally runs on import)
        If Me.ExpandCount = 0 Or _IsImportInProgress Then
            oAgora.Debug.Log("InitialiseConnection", "Once off initialisation Start")

            ' New handlers are stored in SytarelMain first and then initialised; the Database
            ' property reaches them through ConnectionIndex.
            SytarelMain.TableHandlers(Me.ConnectionIndex) = New DatabaseHandlerEnvironmentTableHandler(Me.ConnectionIndex)

            SytarelMain.TableHandlers(Me.ConnectionIndex).InitialiseTableHandlers()

            If SytarelMain.TableHandlers(Me.ConnectionIndex) Is Nothing Then
                oAgora.Debug.Warning("Can't created database table handlers")
                Return SytarelReturnStatus.Failed
            End If

            oAgora.Debug.Log("InitialiseConnection", "Once off initialisation End")
        End If

        ' FailedWithContinueAttempt only logs a warning. FailedAndUnableToContinue shows a message
        ' naming the project, disconnects the node and returns Failed rather than CriticalError,
        ' so a later Expand can try again.
        Select Case Database.EnsureSchemaVersionCurrentForData
            Case VbmSchemaVersionCheckResult.FailedWithContinueAttempt
                oAgora.Debug.Warning("Unable to upgrade the datawarehouse to the version supported in code." & vbCrLf & _
                                        "Will attempt to continue")

            Case VbmSchemaVersionCheckResult.FailedAndUnableToContinue
                SafeMessage(oAgora.Translate("@CONN_DWNEWER", ProjectDisplayName), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
                Disconnect(oAgora.Translate("@DAWA_VERSBAD"))

                Return SytarelReturnStatus.Failed

        End Select


        'Load the configuration file every time.
        LoadConfigurationFile()

        'First run, create the GEM
        If Me.ExpandCount = 0 Then
            ' The GEM must exist before ValidateConfigurationFile and the menu set-up below, which
            ' read GEM.Active; an invalid GEM fails the expand.
            oAgora.Debug.Log("InitialiseConnection", "Once off initialisation Start")

            'SYTAREL EXTENSION MODULES 
            SytarelMain.GEM(Me.ConnectionIndex) = New SytarelExtensionModuleFacade(Me.ConnectionIndex)

            oAgora.Debug.Log("InitialiseConnection", "Once off initialisation End")

            'Validate the GEM
            If Not Me.GEM.IsValid Then Return SytarelReturnStatus.Failed
        End If

        ' Runs after LoadConfigurationFile on every call, so the values just read are checked
        ' against what the configuration allows before any menu or panel uses them.
        ValidateConfigurationFile()

        'FIRST RUN - CREATE THE MENU
        If Me.ExpandCount = 0 Then
            ' A Nothing list from the GEM becomes an empty one, because
            ' InitialiseContextMenuRegister and InitialisePopup read its Count.
            _GemAdjustmentWorkbookCommands = GEM.Active.AdjustmentWorkbookCommandsGet
            If _GemAdjustmentWorkbookCommands Is Nothing Then _GemAdjustmentWorkbookCommands = New List(Of Command)


            ' Order matters: the registers are created and stored in SytarelMain first, since the
            ' menu, toolbar and popup builders and the MenuSystemSecurityApply call after this
            ' block look their items up there by key.
            InitialiseMenuRegisters()
            InitialiseMenu()
            InitialiseToolbar()
            InitialisePopup()
        End If

        'Apply the security rules to change the menu behaviour
        Me.MenuSystemSecurityApply()

        'Create the FileMonitor
        If Me.ExpandCount = 0 Then
            ' Created once per connection; FileCloseDetected deletes temporary files and
            ' FileUpdateDetected writes changed files back to the StoredFile table.
            _FileMonitor = New FileMonitor
            AddHandler _FileMonitor.FileCloseDetected, AddressOf FileCloseDetected
            AddHandler _FileMonitor.FileUpdateDetected, AddressOf FileUpdateDetected
            _FileMonitor.Initialise()
        End If

        Return SytarelReturnStatus.Succeeded
    End Function


    ''' <summary>
    ''' Builds a new configuration for the product, loads its file when present, then takes the
    ''' storage location, transfer style and post-transfer method index from the System table. Each
    ''' missing record is created from the configuration's default and the default becomes current;
    ''' for example with no ConfigTransferStyle record, TransferStyleDefault is written and used.
    ''' </summary>
    Private Sub LoadConfigurationFile()

        'Load up the configuration file.
        _FentenoConfiguration = New FentenoConfiguration(_FentenoProductCode)
        ' Without a configuration file the object keeps whatever values its constructor sets.
        If System.IO.File.Exists(_FentenoConfiguration.PathConfigurationFile) Then _FentenoConfiguration.Load()

        'CONFIGURATION
        Dim mySystemItem As VbmSystemItem

        'The default to use if the configuration is not in the database.
        mySystemItem = Me.Database.TableHandlers.System.Find("ConfigStorageLocation")
        ' A missing record is written with the default and that default becomes current, so the
        ' next call finds the record and reads it instead.
        If mySystemItem Is Nothing Then
            'DATABASE: Create the record.
            mySystemItem = New VbmSystemItem
            mySystemItem.Name = "ConfigStorageLocation"
            ' CStr of an enum stores its numeric text, which the CType conversion on the read side
            ' turns back into the enum.
            mySystemItem.Value = CStr(Me.FentenoConfiguration.StorageLocationDefault)
            Me.Database.TableHandlers.System.WriteSafe(mySystemItem)
            Me.FentenoConfiguration.StorageLocationCurrent = Me.FentenoConfiguration.StorageLocationDefault
        Else
            'READ FROM DATABASE
            Me.FentenoConfiguration.StorageLocationCurrent = CType(mySystemItem.Value, FentenoConfigurationStorageLocation)
        End If


        'TRANSFER STYLE
        mySystemItem = Me.Database.TableHandlers.System.Find("ConfigTransferStyle")
        ' Same read-or-create pattern as the storage location, for the transfer style.
        If mySystemItem Is Nothing Then
            'DATABASE: Create the record.
            mySystemItem = New VbmSystemItem
            mySystemItem.Name = "ConfigTransferStyle"
            mySystemItem.Value = CStr(Me.FentenoConfiguration.TransferStyleDefault)

            Me.Database.TableHandlers.System.WriteSafe(mySystemItem)
            Me.FentenoConfiguration.TransferStyleCurrent = Me.FentenoConfiguration.TransferStyleDefault
        Else
            Me.FentenoConfiguration.TransferStyleCurrent = CType(mySystemItem.Value, FentenoConfigurationTransferStyle)
        End If


        'Load the transfer method.
        mySystemItem = Me.Database.TableHandlers.System.Find("ConfigPostTransferMethodIndex")
        If mySystemItem Is Nothing Then
            'DATABASE: Create the record.
            mySystemItem = New VbmSystemItem
            mySystemItem.Name = "ConfigPostTransferMethodIndex"

            mySystemItem.Value = CStr(Me.FentenoConfiguration.PostTransferMethodDefaultIndex)
            Me.Database.TableHandlers.System.WriteSafe(mySystemItem)
            Me.FentenoConfiguration.PostTransferMethodCurrentIndex = Me.FentenoConfiguration.PostTransferMethodDefaultIndex
        Else
            ' The method index is stored as text and read with CInt; ValidateConfigurationFile
            ' checks it against the list of methods afterwards.
            Me.FentenoConfiguration.PostTransferMethodCurrentIndex = CInt(mySystemItem.Value)
        End If

    End Sub
    ''' <summary>
    ''' Replaces configuration values the current configuration no longer allows with their defaults
    ''' and writes each replacement to the System table, so the database and the in-memory
    ''' configuration agree.
    ''' </summary>
    Private Sub ValidateConfigurationFile()
        Dim mySystemItem As VbmSystemItem

        'Ensure the configuration is still Ok.
        'STORAGE LOCATION
        If (Me.FentenoConfiguration.StorageLocationAllowed And Me.FentenoConfiguration.StorageLocationCurrent) <> Me.FentenoConfiguration.StorageLocationCurrent Then
            Me.FentenoConfiguration.StorageLocationCurrent = Me.FentenoConfiguration.StorageLocationDefault

            mySystemItem = New VbmSystemItem
            mySystemItem.Name = "ConfigStorageLocation"
            mySystemItem.Value = CStr(Me.FentenoConfiguration.StorageLocationCurrent)
            Me.Database.TableHandlers.System.WriteSafe(mySystemItem)
        End If

        'TRANSFER STYLE
        If (Me.FentenoConfiguration.TransferStyleAllowed And Me.FentenoConfiguration.TransferStyleCurrent) <> Me.FentenoConfiguration.TransferStyleCurrent Then
            Me.FentenoConfiguration.TransferStyleCurrent = Me.FentenoConfiguration.TransferStyleDefault

            mySystemItem = New VbmSystemItem
            mySystemItem.Name = "ConfigTransferStyle"
            mySystemItem.Value = CStr(Me.FentenoConfiguration.TransferStyleCurrent)
            Me.Database.TableHandlers.System.WriteSafe(mySystemItem)
        End If

        'Load the transfer method.
        If Me.FentenoConfiguration.PostTransferMethodCurrentIndex > Me.FentenoConfiguration.PostTransferMethods.Count - 1 Then
            Me.FentenoConfiguration.PostTransferMethodCurrentIndex = Me.FentenoConfiguration.PostTransferMethodDefaultIndex

            mySystemItem = New VbmSystemItem
            mySystemItem.Name = "ConfigPostTransferMethodIndex"
            mySystemItem.Value = CStr(Me.FentenoConfiguration.PostTransferMethodCurrentIndex)
            Me.Database.TableHandlers.System.WriteSafe(mySystemItem)
        End If

    End Sub


    ''' <summary>
    ''' Only the Workbook file type is handled; for any other type, an unknown GUID or an exception,
    ''' the result is Nothing. On success the workbook's image is replaced, its processing status
    ''' updated, and the row written back.
    ''' </summary>
    Public Function SaveFileToDatabase(ByVal FileType As VbmBudgetFileType, ByVal WorkbookGuid As String, ByVal File As Byte()) As VbmBudgetFileItemHelperWorkbook
        'FILE TYPE ALLOWS FOR FILES OTHER THAN WORKBOOK
        Dim myWorkbook As VbmBudgetFileItemHelperWorkbook

        Select Case FileType
            Case VbmBudgetFileType.Workbook

                Try
                    ' The GUID is looked up as a workbook file GUID; Nothing here means no such
                    ' workbook on this connection.
                    myWorkbook = Me.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(WorkbookGuid)
                    If myWorkbook Is Nothing Then
                        SaveFileToDatabase = Nothing
                    Else
                        myWorkbook.Workbook.FileImage = File
                        ' The processing status is recomputed with this connection item before the
                        ' row is written, so the stored status follows the new image.
                        myWorkbook.UpdateProcessingStatus(Me)
                        Database.TableHandlers.BudgetFileWorkbookFile.Update(myWorkbook, VbmAuditMessageStyle.IsInvalid, False, Nothing)
                        SaveFileToDatabase = myWorkbook
                    End If
                Catch ex As Exception
                    oAgora.Debug.Log(LS_DEBUG_TYPE.IS_WARNING, "SaveFileToDatabase", WorkbookGuid, ex.Message)
                    ' Exiting leaves the function result at Nothing, the same as for an unknown
                    ' GUID.
                    Exit Function
                End Try

        End Select
    End Function


    ''' <summary>
    ''' Builds the Edit and Action menus into a temporary ToolStrip, lets the console fill
    ''' ConnectionMenuStrip with its default items, then walks those items: under Help it swaps the
    ''' help item for one with this application's help text and puts this application's About entry
    ''' in front of the default About, and it moves the Edit and Action menus in front of the Help
    ''' menu.
    ''' </summary>
    Private Sub InitialiseMenu()
        Dim myToolStrip As ToolStrip
        Dim myItem As ToolStripItem
        Dim i As Integer
        Dim j As Integer
        Dim l As Integer

        'ConnectionMenu
        myToolStrip = InitialiseBarItems(SytarelMain.MenuStripItemRegister(Me.ConnectionIndex), FilterComboMenu, "Menu")
        ' The console's default items are generated first so the Help menu exists to be searched
        ' for below.
        oConsole.GenerateDefaultMenuStrip(Me.ConnectionMenuStrip)

        'Add and remove the etra bars
        For i = 0 To Me.ConnectionMenuStrip.Items.Count - 1
            myItem = Me.ConnectionMenuStrip.Items(i)

            ' Only the Help parent is changed; all other default items stay as generated.
            Select Case myItem.Name
                Case "ConsoleManagerParentBarHelp"
                    With CType(myItem, System.Windows.Forms.ToolStripMenuItem)
                        For j = 0 To .DropDownItems.Count - 1
                            Select Case .DropDownItems(j).Name
                                Case "ConsoleManagerMenuItemHelp"
                                    ' The default help entry is removed and a new one carrying
                                    ' ConsoleApplication.HelpText is inserted at the same
                                    ' position.
                                    .DropDownItems.RemoveAt(j)
                                    Dim myConMenuHelp As New ConsoleMenuBarItem(New Console.CommandHelp(SytarelMain.ConsoleApplication.HelpText))
                                    .DropDownItems.Insert(j, myConMenuHelp.Extender)

                                Case "ConsoleManagerMenuItemAbout"
                                    ' The registered About item is inserted at the default About's
                                    ' position, pushing the default down one place.
                                    .DropDownItems.Insert(j, CType(SytarelMain.MenuStripItemRegister(Me.ConnectionIndex)("SytarelAboutNoIcon"), ConsoleMenuBarItem).Extender)
                            End Select
                        Next

                        ' Adding a ToolStripItem to another strip takes it out of its old owner,
                        ' so the loop runs backwards to keep the remaining indexes valid.
                        ' Inserting each item at Help's position also keeps their order: Action
                        ' goes in first, then Edit in front of it, giving Edit, Action, Help.
                        For l = myToolStrip.Items.Count - 1 To 0 Step -1
                            Me.ConnectionMenuStrip.Items.Insert(i, myToolStrip.Items.Item(l))
                        Next

                    End With
            End Select

        Next

    End Sub
    ''' <summary>
    ''' Separators are found by the name they were registered under; a name missing from the
    ''' register makes the cast yield Nothing and the call throw.
    ''' </summary>
    Private Sub SeparatorSystemSecurityApplyHelper(ByVal Register As Hashtable, ByVal Id As String, ByVal IsVisible As Boolean)
        CType(Register(Id), ToolStripSeparator).Visible = IsVisible
    End Sub

    ''' <summary>
    ''' Sets the popup item and the command of the same key together, so a hidden popup item's
    ''' command is also marked invisible.
    ''' </summary>
    Private Sub ContextMenuSecurityApplyHelper(ByVal CommandRegister As Hashtable, ByVal ContextMenuStripItemRegister As Hashtable, ByVal Id As String, ByVal IsVisible As Boolean)
        CType(ContextMenuStripItemRegister.Item(Id), ConsoleMenuBarItem).Extender.Visible = IsVisible
        CType(CommandRegister(Id), Command).Visible = IsVisible
    End Sub

    ''' <summary>
    ''' The menu item, toolbar button and command registered under one key by
    ''' InitialiseMenuRegistersHelper are shown or hidden together, so a permission removes the
    ''' function from every surface at once.
    ''' </summary>
    Private Sub MenuSystemSecurityApplyHelper(ByVal CommandRegister As Hashtable, ByVal MenuStripItemRegister As Hashtable, ByVal ToolStripItemRegister As Hashtable, ByVal Id As String, ByVal IsVisible As Boolean)
        CType(MenuStripItemRegister(Id), ConsoleMenuBarItem).Extender.Visible = IsVisible
        CType(ToolStripItemRegister(Id), ConsoleToolBarButton).Extender.Visible = IsVisible
        CType(CommandRegister(Id), Command).Visible = IsVisible
    End Sub

    ''' <summary>
    ''' Adjusts popup items that depend on the selected object. Permissions come from the current
    ''' user's budget-user record for the selected object's GUID, and a generic super user gets all
    ''' of them. The adjustment submenu shows only for a workbook whose parent group is an
    ''' adjustment group, and delete follows the style-specific delete bit. Every error is
    ''' swallowed, leaving the items as they were.
    ''' </summary>
    Private Sub MenuSystemSelectionUpdate()
        Dim myPermissions As Int32
        Dim myUserBudgetSecurity As VbmBudgetUser
        Dim myContextMenuStripItemRegister, myCommandRegister As Hashtable
        Dim myIsVisible As Boolean
        Dim myBudget As SytarelBudgetObject

        Try
            Dim myMenuStripItemRegister As Hashtable = SytarelMain.MenuStripItemRegister(Me.ConnectionIndex)
            Dim myToolStripItemRegister As Hashtable = SytarelMain.ToolStripItemRegister(Me.ConnectionIndex)
            myContextMenuStripItemRegister = SytarelMain.ContextMenuStripItemRegister(Me.ConnectionIndex)
            Dim mySeparatorItemRegister As Hashtable = SytarelMain.SeparatorItemRegister(Me.ConnectionIndex)
            myCommandRegister = SytarelMain.CommandRegister(Me.ConnectionIndex)

            'Update for the object (move me if possible)
            myBudget = New SytarelBudgetObject(oConsole.GetSelectedNode.ConsoleTreeItemGet)

            Dim myUser As VbmUser = Me.Filter.CurrentUser
            ' Without a budget-user record the permissions stay 0, so every delete bit below is
            ' off unless the profile check grants all.
            myUserBudgetSecurity = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(myUser.UserId, myBudget.Guid)
            If Not myUserBudgetSecurity Is Nothing Then myPermissions = myUserBudgetSecurity.Permissions

            ' A profile granting the generic super-user right overrides the per-budget record
            ' entirely.
            If oAgora.User.ProfileGrantsAccessTo(myUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                myPermissions = SecuritySettings.VbmSecuritySettingsStyle.All
            End If

            ' The visibility starts False, so budgets, groups and other selections always hide the
            ' adjustment submenu.
            myIsVisible = False
            If myBudget.Style = VbmBudgetObjectStyle.Workbook Then
                Dim myWorkbookGroup As VbmBudgetGroupItem
                myWorkbookGroup = Me.Database.TableHandlers.BudgetGroup.FindByGuid(myBudget.ParentGuid)
                If myWorkbookGroup.IsAdjustmentGroup Then myIsVisible = True
            End If
            ' A Hashtable returns Nothing for a missing key; the submenu is registered only when
            ' the GEM supplied adjustment commands, hence the check before use.
            Dim myAdjustmentMenu As System.Windows.Forms.ToolStripMenuItem = CType(myContextMenuStripItemRegister.Item("SytarelAdjustmentWorkbook.Popup"), System.Windows.Forms.ToolStripMenuItem)
            If myAdjustmentMenu IsNot Nothing Then myAdjustmentMenu.Visible = myIsVisible


            ' Each style tests its own delete bit. Example: a user whose record holds only
            ' BudgetDelete sees Delete on a budget but not on a group or workbook; other styles
            ' leave the item as it was.
            If myBudget.Style = VbmBudgetObjectStyle.Budget Then
                myIsVisible = Not (myPermissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetDelete) = 0
                ContextMenuSecurityApplyHelper(myCommandRegister, myContextMenuStripItemRegister, "SytarelDelete.Popup", myIsVisible)
            ElseIf myBudget.Style = VbmBudgetObjectStyle.Group Then
                myIsVisible = Not (myPermissions And SecuritySettings.VbmSecuritySettingsStyle.GroupDelete) = 0
                ContextMenuSecurityApplyHelper(myCommandRegister, myContextMenuStripItemRegister, "SytarelDelete.Popup", myIsVisible)
            ElseIf myBudget.Style = VbmBudgetObjectStyle.Workbook Then
                myIsVisible = Not (myPermissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDelete) = 0
                ContextMenuSecurityApplyHelper(myCommandRegister, myContextMenuStripItemRegister, "SytarelDelete.Popup", myIsVisible)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows or hides menu items, toolbar buttons, popup items, separators and commands by the
    ''' current user's general permission bits, one key at all its places. All steps share one Try,
    ''' so an exception at any key skips every step after it.
    ''' </summary>
    Private Sub MenuSystemSecurityApply()
        Dim myUser As VbmUser = Me.Filter.CurrentUser
        Dim myIsVisible As Boolean
        Try
            Dim myMenuStripItemRegister As Hashtable = SytarelMain.MenuStripItemRegister(Me.ConnectionIndex)
            Dim myToolStripItemRegister As Hashtable = SytarelMain.ToolStripItemRegister(Me.ConnectionIndex)
            Dim myContextMenuStripItemRegister As Hashtable = SytarelMain.ContextMenuStripItemRegister(Me.ConnectionIndex)
            Dim mySeparatorItemRegister As Hashtable = SytarelMain.SeparatorItemRegister(Me.ConnectionIndex)
            Dim myCommandRegister As Hashtable = SytarelMain.CommandRegister(Me.ConnectionIndex)

            ' Each setting tests one bit of the user's permission mask; a non-zero AND means the
            ' bit is set.
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelManageProfiles", (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralProfileManager) <> 0)

            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralStoredFileManager) <> 0
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelManageStoredFiles", myIsVisible)
            Me.ContextMenuSecurityApplyHelper(myCommandRegister, myContextMenuStripItemRegister, "SytarelNewStoredFile.Popup", myIsVisible)

            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralUserDefinedFieldsManager) <> 0
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelManageUserDefinedFields", myIsVisible)
            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralTemplateManager) <> 0
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelManageWorkbookTemplates", myIsVisible)
            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralStatusCodesManager) <> 0
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelManageWorkbookStatus", myIsVisible)

            ' The Security submenu and its three items share one bit, so they are always shown or
            ' hidden together.
            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralSecurityManager) <> 0
            CType(myMenuStripItemRegister("SytarelSecurityMenu.Menu"), System.Windows.Forms.ToolStripMenuItem).Visible = myIsVisible

            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelManageUsers", myIsVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelManageBudgetUsers", myIsVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelReportSecurity", myIsVisible)



            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelFilterBasic", (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralFilterManager) <> 0)

            'Now we check for permissions on validate and transfer not just file management 
            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralTransferManager) <> 0
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelValidateWorkbooks", myIsVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelTransferWorkbooks", myIsVisible)


            ' The dispatch-and-receive separators show when either bit is set. Example: a user
            ' with only GeneralReceiveManager keeps the separator and the receive item but loses
            ' the dispatch menus.
            Dim myIsParentGroupVisible As Boolean = (myUser.Permissions And (SecuritySettings.VbmSecuritySettingsStyle.GeneralDispatchManager Or SecuritySettings.VbmSecuritySettingsStyle.GeneralReceiveManager)) <> 0

            'SHOW SEPARATOR
            Me.SeparatorSystemSecurityApplyHelper(mySeparatorItemRegister, "SytarelSeparatorDispatchAndReceive.Menu", myIsParentGroupVisible)
            Me.SeparatorSystemSecurityApplyHelper(mySeparatorItemRegister, "SytarelSeparatorDispatchAndReceive.Popup", myIsParentGroupVisible)

            ' Dispatch by file system, by email and reminders sit under the Dispatch menu, so
            ' hiding the menu hides its entries on that surface too; the Menu, Panel and Popup
            ' variants are still set one by one.
            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralDispatchManager) <> 0

            'OTHERS
            CType(myMenuStripItemRegister("SytarelDispatchMenu.Menu"), System.Windows.Forms.ToolStripMenuItem).Visible = myIsVisible
            CType(myContextMenuStripItemRegister("SytarelDispatchMenu.Popup"), System.Windows.Forms.ToolStripMenuItem).Visible = myIsVisible

            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelDispatchToFileSystem.Menu", myIsVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelDispatchToFileSystem.Panel", myIsVisible)
            Me.ContextMenuSecurityApplyHelper(myCommandRegister, myContextMenuStripItemRegister, "SytarelDispatchToFileSystem.Popup", myIsVisible)

            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelDispatchViaEmail.Menu", myIsVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelDispatchViaEmail.Panel", myIsVisible)
            Me.ContextMenuSecurityApplyHelper(myCommandRegister, myContextMenuStripItemRegister, "SytarelDispatchViaEmail.Popup", myIsVisible)

            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralRemindersManager) <> 0
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelReminder.Menu", myIsVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelReminder.Panel", myIsVisible)
            Me.ContextMenuSecurityApplyHelper(myCommandRegister, myContextMenuStripItemRegister, "SytarelReminder.Popup", myIsVisible)


            ' Receive is not in the Dispatch submenu, so it is set apart with its own bit.
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelReceiveFromFileSystem", (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralReceiveManager) <> 0)

            'BACKUP/RESTORE
            myIsVisible = (myUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralBackupAndRestoreManager) <> 0
            ' Backup and restore share one bit, and so do their separators on the menu and the
            ' popup.
            myIsParentGroupVisible = myIsVisible
            Me.SeparatorSystemSecurityApplyHelper(mySeparatorItemRegister, "SytarelSeparatorBackupAndRestore.Menu", myIsParentGroupVisible)
            Me.SeparatorSystemSecurityApplyHelper(mySeparatorItemRegister, "SytarelSeparatorBackupAndRestore.Popup", myIsParentGroupVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelBackup.Menu", myIsVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelBackup.Panel", myIsVisible)

            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelRestore.Menu", myIsVisible)
            Me.MenuSystemSecurityApplyHelper(myCommandRegister, myMenuStripItemRegister, myToolStripItemRegister, "SytarelRestore.Panel", myIsVisible)

        Catch ex As Exception
            oAgora.Debug.Warning("Error building menu system", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' On failure this exits before the assignment at the end, so SytarelMain.ConnectionToolStrip
    ''' keeps its previous value.
    ''' </summary>
    Private Sub InitialiseToolbar()
        'ImportZone
        'ConnectionToolBar
        Dim ToolStrip As New ToolStrip
        Dim myImportZone As Object
        Dim myFilter As ToolStripLabel
        Dim myToolStripItemRegister As Hashtable

        Try

            ' Each button comes from the toolbar register, so it shares its command, and therefore
            ' its enabled state, with the menu item of the same key.
            myToolStripItemRegister = SytarelMain.ToolStripItemRegister(Me.ConnectionIndex)

            'Icons
            ToolStrip.Items.Add(CType(myToolStripItemRegister("SytarelManageWorkbooks"), ConsoleToolBarButton).Extender)
            ' Toolbar buttons come from the toolbar register, separate from the menu items of
            ' the same ids; "SytarelBackup.Menu" here is that id's button.
            ToolStrip.Items.Add(CType(myToolStripItemRegister("SytarelValidateWorkbooks"), ConsoleToolBarButton).Extender)
            ToolStrip.Items.Add(CType(myToolStripItemRegister("SytarelTransferWorkbooks"), ConsoleToolBarButton).Extender)
            ToolStrip.Items.Add(New ToolStripSeparator)

            ' A plain label in front of the toolbar's own filter combo; both texts use the
            ' translated filter caption.
            myFilter = New ToolStripLabel
            With myFilter
                .Name = "FilterLabel"
                .Text = oAgora.Translate("@FILTER")
                .ToolTipText = oAgora.Translate("@FILTER")
            End With
            ToolStrip.Items.Add(myFilter)
            ' The toolbar gets its own combo; SynchroniseFilterBasic keeps it in step with the
            ' menu and popup combos.
            ToolStrip.Items.Add(Me.FilterComboToolbar.Extender)
            ToolStrip.Items.Add(CType(myToolStripItemRegister("SytarelFilterBasic"), ConsoleToolBarButton).Extender)
            ToolStrip.Items.Add(New ToolStripSeparator)

            'BACKUP/RESTORE
            ToolStrip.Items.Add(CType(myToolStripItemRegister("SytarelBackup.Menu"), ConsoleToolBarButton).Extender)
            ToolStrip.Items.Add(CType(myToolStripItemRegister("SytarelRestore.Menu"), ConsoleToolBarButton).Extender)
            ToolStrip.Items.Add(New ToolStripSeparator)

            'ImportZone
            myImportZone = New ToolStripTextBox
            ' The text box is read-only and accepts drops, so it works as a drop target rather
            ' than an input field; its Tag carries the connection index.
            With myImportZone
                .AllowDrop = True
                .Text = oAgora.Translate("@BGT_IMPZONE")
                .Font = New Font("Tahoma", 8.25, FontStyle.Bold)
                .BackColor = Color.Blue
                .ForeColor = Color.White
                .Name = "tstbImportZone"
                .ReadOnly = True
                .Size = New System.Drawing.Size(100, 25)
                .TextBoxTextAlign = HorizontalAlignment.Center
                .ToolTipText = oAgora.Translate("@BGT_IMPZONE")
                .Tag = Me.ConnectionIndex
            End With
            ' Kept per connection so the import zone can be reached through SytarelMain; its Tag
            ' carries the connection index.
            SytarelMain.ImportZoneToolbarItem(Me.ConnectionIndex) = myImportZone
            ToolStrip.Items.Add(myImportZone)

            ToolStrip.Items.Add(New ToolStripSeparator)
            ' The About button uses the "SytarelAbout" command, which is separate from the popup's
            ' "SytarelAbout.Popup" entry.
            ToolStrip.Items.Add(CType(myToolStripItemRegister("SytarelAbout"), ConsoleToolBarButton).Extender)

        Catch ex As Exception
            oAgora.Debug.Warning("Error building menu system", ex.Message)
            Exit Sub

        End Try

        SytarelMain.ConnectionToolStrip(Me.ConnectionIndex) = ToolStrip
    End Sub
    ''' <summary>
    ''' Builds ConnectionContextMenuStrip from the context-menu register: a New submenu, edit, grid
    ''' view and delete, expand and collapse, a Utilities submenu, a Dispatch submenu, print,
    ''' formula linking, an optional adjustment-workbook submenu and About. Each submenu it creates
    ''' is registered under its name; Hashtable.Add throws on a repeated key, so this may only run
    ''' once per register.
    ''' </summary>
    Private Sub InitialisePopup()
        Dim ContextMenuStripItemRegister As Hashtable = SytarelMain.ContextMenuStripItemRegister(Me.ConnectionIndex)
        Dim strMenuPrefix As String = "Popup"
        Dim myMenu As System.Windows.Forms.ToolStripMenuItem

        Dim myNewMenu As ToolStripMenuItem = New ToolStripMenuItem
        With myNewMenu
            .Name = "SytarelNewMenu." & strMenuPrefix
            .Text = oAgora.Translate("@NEW&")
        End With
        ' Group menus are registered so they can be found by name later. For example,
        ' MenuSystemSecurityApply looks up "SytarelDispatchMenu.Popup" to hide it.
        ContextMenuStripItemRegister.Add(myNewMenu.Name, myNewMenu)
        ' The four New entries must already be in the register, which
        ' InitialiseContextMenuRegister fills from InitialiseMenuRegisters before this runs.
        myNewMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelNewBudget.Popup"), ConsoleMenuBarItem).Extender)
        myNewMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelNewBudgetGroup.Popup"), ConsoleMenuBarItem).Extender)
        myNewMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelNewWorkbook.Popup"), ConsoleMenuBarItem).Extender)
        myNewMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelNewStoredFile.Popup"), ConsoleMenuBarItem).Extender)

        ' Items appear in the popup in the order they are added here.
        ConnectionContextMenuStrip.Items.Add(myNewMenu)
        ConnectionContextMenuStrip.Items.Add(CType(ContextMenuStripItemRegister("SytarelEdit.Popup"), ConsoleMenuBarItem).Extender)
        ConnectionContextMenuStrip.Items.Add(CType(ContextMenuStripItemRegister("SytarelGridView.Popup"), ConsoleMenuBarItem).Extender)

        ConnectionContextMenuStrip.Items.Add(CType(ContextMenuStripItemRegister("SytarelDelete.Popup"), ConsoleMenuBarItem).Extender)
        ConnectionContextMenuStrip.Items.Add(New ToolStripSeparator)

        ConnectionContextMenuStrip.Items.Add(CType(ContextMenuStripItemRegister("SytarelExpandAll.Popup"), ConsoleMenuBarItem).Extender)
        ConnectionContextMenuStrip.Items.Add(CType(ContextMenuStripItemRegister("SytarelCollapseAll.Popup"), ConsoleMenuBarItem).Extender)
        ConnectionContextMenuStrip.Items.Add(New ToolStripSeparator)

        ' Copy structure, cut and paste are grouped under one translated Utilities submenu.
        Dim myUtilityMenu As ToolStripMenuItem = New ToolStripMenuItem
        With myUtilityMenu
            .Name = "SytarelUtilitiesMenu." & strMenuPrefix
            .Text = oAgora.Translate("@BGT_UTILITIES")
        End With
        ContextMenuStripItemRegister.Add(myUtilityMenu.Name, myUtilityMenu)
        myUtilityMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelCopyStructure.Popup"), ConsoleMenuBarItem).Extender)
        myUtilityMenu.DropDownItems.Add(New ToolStripSeparator)
        myUtilityMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelCut.Popup"), ConsoleMenuBarItem).Extender)
        myUtilityMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelPaste.Popup"), ConsoleMenuBarItem).Extender)

        ConnectionContextMenuStrip.Items.Add(myUtilityMenu)

        'ONLY NEED TO START IF THERE ARE EOM COMMANDS FOUND IN THE CURRENT SELECTION
        myMenu = New ToolStripMenuItem
        With myMenu
            .Name = "SytarelDispatchMenu." & strMenuPrefix
            .Text = oAgora.Translate("@BGT_DISPATCH&")
        End With
        ContextMenuStripItemRegister.Add(myMenu.Name, myMenu)
        myMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelDispatchToFileSystem.Popup"), ConsoleMenuBarItem).Extender)
        myMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelDispatchViaEmail.Popup"), ConsoleMenuBarItem).Extender)
        myMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelReminder.Popup"), ConsoleMenuBarItem).Extender)

        ' MenuSystemSecurityApply hides this Dispatch submenu by name when the user lacks the
        ' dispatch bit.
        ConnectionContextMenuStrip.Items.Add(myMenu)
        ConnectionContextMenuStrip.Items.Add(CType(ContextMenuStripItemRegister("SytarelPrint.Popup"), ConsoleMenuBarItem).Extender)
        ConnectionContextMenuStrip.Items.Add(CType(ContextMenuStripItemRegister("SytarelLinkXlFormulas.Popup"), ConsoleMenuBarItem).Extender)
        ConnectionContextMenuStrip.Items.Add(New ToolStripSeparator)

        ' The adjustment submenu exists only when the GEM supplied commands;
        ' MenuSystemSelectionUpdate checks for its absence before use.
        If _GemAdjustmentWorkbookCommands.Count <> 0 Then
            Dim myAdjustmentWorkbookMenu As ToolStripMenuItem = New ToolStripMenuItem
            With myAdjustmentWorkbookMenu
                .Name = "SytarelAdjustmentWorkbook." & strMenuPrefix
                .Text = oAgora.Translate("@WB_ADJUSTMNT&")
            End With
            ContextMenuStripItemRegister.Add(myAdjustmentWorkbookMenu.Name, myAdjustmentWorkbookMenu)
            For i As Integer = 0 To _GemAdjustmentWorkbookCommands.Count - 1
                ' The key must match the name built in InitialiseContextMenuRegister. Example:
                ' for i = 0 it is "SytarelAdjustmentWorkbookCommand#0.Popup".
                myAdjustmentWorkbookMenu.DropDownItems.Add(CType(ContextMenuStripItemRegister("SytarelAdjustmentWorkbookCommand#" & i.ToString & ".Popup"), ConsoleMenuBarItem).Extender)
            Next
            ConnectionContextMenuStrip.Items.Add(myAdjustmentWorkbookMenu)
        End If

        ' About is always the last popup entry.
        ConnectionContextMenuStrip.Items.Add(CType(ContextMenuStripItemRegister("SytarelAbout.Popup"), ConsoleMenuBarItem).Extender)
    End Sub
    ''' <summary>
    ''' Creates a separator named after its key and stores it, so MenuSystemSecurityApply can later
    ''' find and hide it by that key.
    ''' </summary>
    Private Sub InitialiseSeparatorRegistersHelper(ByVal Register As Hashtable, ByVal Id As String)
        Dim mySeparator As ToolStripSeparator
        mySeparator = New ToolStripSeparator
        mySeparator.Name = Id
        Register.Add(Id, mySeparator)
    End Sub

    ''' <summary>
    ''' One Command backs both a menu item and a toolbar button, both named Id, and all three go
    ''' into their registers under Id. Hashtable.Add throws on a repeated key, so each Id may be
    ''' registered once per set of registers.
    ''' </summary>
    Private Sub InitialiseMenuRegistersHelper(ByVal CommandRegister As Hashtable, ByVal MenuStripItemRegister As Hashtable, ByVal ToolStripItemRegister As Hashtable, ByVal c As Command, ByVal Id As String)
        Dim myMenuStripItem As ConsoleMenuBarItem
        Dim myToolStripItem As ConsoleToolBarButton
        myMenuStripItem = New ConsoleMenuBarItem(c)
        myMenuStripItem.Extender.Name = Id
        myToolStripItem = New ConsoleToolBarButton(c)
        myToolStripItem.Extender.Name = Id
        CommandRegister.Add(Id, c)
        MenuStripItemRegister.Add(Id, myMenuStripItem)
        ToolStripItemRegister.Add(Id, myToolStripItem)
    End Sub

    ''' <summary>
    ''' Creates the four per-connection registers, stores them in SytarelMain before filling them,
    ''' and registers every menu-bar and toolbar command plus the named separators. It ends by
    ''' building the context-menu register, which reads the same command register back from
    ''' SytarelMain.
    ''' </summary>
    Private Sub InitialiseMenuRegisters()
        Dim CommandRegister As Hashtable = New Hashtable
        Dim MenuStripItemRegister As Hashtable = New Hashtable
        Dim ToolStripItemRegister As Hashtable = New Hashtable
        Dim SeparatorItemRegister As Hashtable = New Hashtable

        'Put the registers where they can be cleaned
        SytarelMain.CommandRegister(Me.ConnectionIndex) = CommandRegister
        SytarelMain.MenuStripItemRegister(Me.ConnectionIndex) = MenuStripItemRegister
        SytarelMain.ToolStripItemRegister(Me.ConnectionIndex) = ToolStripItemRegister
        SytarelMain.SeparatorItemRegister(Me.ConnectionIndex) = SeparatorItemRegister

        ' "SytarelEditSelection" is registered here but none of the builders in this class place
        ' it.
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandEditItem(Me.ConnectionIndex), "SytarelEditSelection")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageContacts(Me.ConnectionIndex), "SytarelManageContacts")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageProfiles(Me.ConnectionIndex), "SytarelManageProfiles")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageBudgets(Me.ConnectionIndex), "SytarelManageBudgets")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageBudgetGroups(Me.ConnectionIndex), "SytarelManageBudgetGroups")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageWorkbooks(Me.ConnectionIndex), "SytarelManageWorkbooks")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandWorkbookTemplates(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelManageWorkbookTemplates")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageUserDefinedFields(Me.ConnectionIndex), "SytarelManageUserDefinedFields")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageStoredFiles(Me.ConnectionIndex), "SytarelManageStoredFiles")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageWorkbookStatus(Me.ConnectionIndex), "SytarelManageWorkbookStatus")
        ' The ".Menu" suffix keeps this grid-view command apart from the popup's
        ' "SytarelGridView.Popup", which has its own command.
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandGridView(Me.ConnectionIndex), "SytarelGridView.Menu")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageUsers(Me.ConnectionIndex), "SytarelManageUsers")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageBudgetSecurity(Me.ConnectionIndex), "SytarelManageBudgetUsers")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandReportSecurity(Me.ConnectionIndex), "SytarelReportSecurity")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageFilterBasic(Me.ConnectionIndex), "SytarelFilterBasic")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageValidation(Me.ConnectionIndex), "SytarelValidateWorkbooks")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageTransfer(Me.ConnectionIndex), "SytarelTransferWorkbooks")

        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandManageWorkbookUtilities(Me.ConnectionIndex), "SytarelWorkbookUtilities")

        ' Separators are registered before the items they divide; InitialiseBarItems fetches the
        ' ".Menu" one by suffix.
        InitialiseSeparatorRegistersHelper(SeparatorItemRegister, "SytarelSeparatorDispatchAndReceive.Menu")
        InitialiseSeparatorRegistersHelper(SeparatorItemRegister, "SytarelSeparatorDispatchAndReceive.Popup")

        ' Dispatch, reminder, backup and restore each get two commands: the MenuSystem-scoped
        ' ".Menu" one for the menu bar and the Panel-scoped ".Panel" one that Expand puts in
        ' Commands for the icon panel.
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandDispatchToFileSystem(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelDispatchToFileSystem.Menu")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandDispatchToFileSystem(CommandScope.Panel, Me.ConnectionIndex), "SytarelDispatchToFileSystem.Panel")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandDispatchViaEmail(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelDispatchViaEmail.Menu")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandDispatchViaEmail(CommandScope.Panel, Me.ConnectionIndex), "SytarelDispatchViaEmail.Panel")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandReminders(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelReminder.Menu")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandReminders(CommandScope.Panel, Me.ConnectionIndex), "SytarelReminder.Panel")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandReceiveFromFileSystem(Me.ConnectionIndex), "SytarelReceiveFromFileSystem")


        InitialiseSeparatorRegistersHelper(SeparatorItemRegister, "SytarelSeparatorBackupAndRestore.Menu")
        InitialiseSeparatorRegistersHelper(SeparatorItemRegister, "SytarelSeparatorBackupAndRestore.Popup")

        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandBackup(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelBackup.Menu")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandBackup(CommandScope.Panel, Me.ConnectionIndex), "SytarelBackup.Panel")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandRestore(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelRestore.Menu")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandRestore(CommandScope.Panel, Me.ConnectionIndex), "SytarelRestore.Panel")

        ' Two About commands differ only in the Boolean argument; "SytarelAbout" goes on the
        ' toolbar and "SytarelAboutNoIcon" into the Help menu.
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandAboutConsoleApplication(ConsoleApplication, True), "SytarelAbout")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandAboutConsoleApplication(ConsoleApplication, False), "SytarelAboutNoIcon")
        InitialiseMenuRegistersHelper(CommandRegister, MenuStripItemRegister, ToolStripItemRegister, New CommandBalanceMethodManager(Me.ConnectionIndex), "SytarelManageBalanceMethod.Menu")
        ' This reads CommandRegister back from SytarelMain, so it must run after the registers are
        ' stored there.
        InitialiseContextMenuRegister()

    End Sub
    ''' <summary>
    ''' Popup items get a menu item only, no toolbar button, but their commands still go into the
    ''' shared command register so ContextMenuSecurityApplyHelper finds both.
    ''' </summary>
    Private Sub InitialiseContextMenuRegistersHelper(ByVal CommandRegister As Hashtable, ByVal ContextMenuStripItemRegister As Hashtable, ByVal c As Command, ByVal Id As String)
        Dim myMenuStripItem As ConsoleMenuBarItem
        myMenuStripItem = New ConsoleMenuBarItem(c)
        myMenuStripItem.Extender.Name = Id
        CommandRegister.Add(Id, c)
        ContextMenuStripItemRegister.Add(Id, myMenuStripItem)
    End Sub
    ''' <summary>
    ''' Creates this connection's context-menu register, stores it in SytarelMain, and registers
    ''' every popup command under a ".Popup" key, adding one key per GEM adjustment command.
    ''' </summary>
    Private Sub InitialiseContextMenuRegister()

        Dim ContextMenuStripItemRegister As Hashtable = New Hashtable
        Dim CommandRegister As Hashtable
        Dim mySeparatorItemRegister As Hashtable
        Dim myCommand As Command
        SytarelMain.ContextMenuStripItemRegister(Me.ConnectionIndex) = ContextMenuStripItemRegister

        CommandRegister = SytarelMain.CommandRegister(Me.ConnectionIndex)

        mySeparatorItemRegister = SytarelMain.SeparatorItemRegister(Me.ConnectionIndex)

        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemNewBudget(Me.ConnectionIndex), "SytarelNewBudget.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemNewBudgetGroup(Me.ConnectionIndex), "SytarelNewBudgetGroup.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemNewBudgetWorkbook(Me.ConnectionIndex), "SytarelNewWorkbook.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemNewStoredFile(Me.ConnectionIndex), "SytarelNewStoredFile.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandEditItem(Me.ConnectionIndex), "SytarelEdit.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemDelete(Me.ConnectionIndex), "SytarelDelete.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemExpandAll(Me.ConnectionIndex), "SytarelExpandAll.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemBudgetReport(Me.ConnectionIndex), "SytarelPrint.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandGridView(Me.ConnectionIndex), "SytarelGridView.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemCollapseAll(Me.ConnectionIndex), "SytarelCollapseAll.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemCopyStructure(Me.ConnectionIndex), "SytarelCopyStructure.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemCut(Me.ConnectionIndex), "SytarelCut.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemPaste(Me.ConnectionIndex), "SytarelPaste.Popup")

        ' The popup dispatch and reminder commands use MenuSystem scope, the same as the menu-bar
        ' versions, not Panel scope.
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandDispatchToFileSystem(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelDispatchToFileSystem.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandDispatchViaEmail(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelDispatchViaEmail.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandReminders(CommandScope.MenuSystem, Me.ConnectionIndex), "SytarelReminder.Popup")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, New CommandItemLinkXlFormulas(Me.ConnectionIndex), "SytarelLinkXlFormulas.Popup")

        ' Keys are numbered from 0 in the order the GEM returned the commands; InitialisePopup
        ' rebuilds the same keys to find them.
        If _GemAdjustmentWorkbookCommands.Count <> 0 Then
            For i As Integer = 0 To _GemAdjustmentWorkbookCommands.Count - 1
                myCommand = New CommandAdjustmentWorkbookCommandHandler(Me.ConnectionIndex, _GemAdjustmentWorkbookCommands(i))
                Dim ConsoleMenuBarItem As ConsoleMenuBarItem
                ConsoleMenuBarItem = New ConsoleMenuBarItem(myCommand)

                InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, myCommand, "SytarelAdjustmentWorkbookCommand#" & i.ToString & ".Popup")
            Next
        End If

        ' A separate About command so its text can differ from the toolbar's "SytarelAbout"
        ' without affecting it.
        myCommand = New CommandAboutConsoleApplication(ConsoleApplication, True)
        myCommand.Text = oAgora.Translate("@ABOUT")
        InitialiseContextMenuRegistersHelper(CommandRegister, ContextMenuStripItemRegister, myCommand, "SytarelAbout.Popup")
    End Sub

    ''' <summary>
    ''' Builds the Edit menu (with nested Security and Filter submenus) and the Action menu (with a
    ''' nested Dispatch submenu) on a new ToolStrip and returns it, or Nothing if anything fails.
    ''' Group menus are stored in the same register as the command items, with MenuStyle appended to
    ''' their names.
    ''' </summary>
    Private Function InitialiseBarItems(ByVal Register As Hashtable, ByVal FilterCombo As ConsoleMenuBarItemComboBox, ByVal MenuStyle As String) As ToolStrip
        Dim mnuEdit As System.Windows.Forms.ToolStripMenuItem
        Dim mnuAction As System.Windows.Forms.ToolStripMenuItem
        Dim mnuSecurity As System.Windows.Forms.ToolStripMenuItem
        Dim mnuFilter As System.Windows.Forms.ToolStripMenuItem
        Dim mnuDispatch As System.Windows.Forms.ToolStripMenuItem
        Dim ToolStrip As ToolStrip

        ToolStrip = New ToolStrip
        Try
            mnuEdit = New System.Windows.Forms.ToolStripMenuItem
            With mnuEdit
                .Name = "SytarelEditMenu." & MenuStyle
                .Text = oAgora.Translate("@EDIT&")
            End With
            ' Group menus go into the same register as the command items, with MenuStyle
            ' appended. MenuStyle "Menu" gives "SytarelSecurityMenu.Menu", the key
            ' MenuSystemSecurityApply looks up.
            Register.Add(mnuEdit.Name, mnuEdit)
            ' Items are fetched by key and cast to ConsoleMenuBarItem; a key missing from the
            ' register yields Nothing and makes the cast throw into the catch below.
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageContacts"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageProfiles"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(New ToolStripSeparator)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageBudgets"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageBudgetGroups"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageWorkbooks"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageWorkbookTemplates"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageUserDefinedFields"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageStoredFiles"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageWorkbookStatus"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(New ToolStripSeparator)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelGridView.Menu"), ConsoleMenuBarItem).Extender)

            ' The Security submenu is nested inside Edit; MenuSystemSecurityApply finds it as
            ' "SytarelSecurityMenu.Menu" and hides it as a whole.
            mnuSecurity = New System.Windows.Forms.ToolStripMenuItem
            With mnuSecurity
                .Name = "SytarelSecurityMenu." & MenuStyle
                .Text = oAgora.Translate("@SECURITY &S")
            End With
            Register.Add(mnuSecurity.Name, mnuSecurity)
            mnuSecurity.DropDownItems.Add(CType(Register.Item("SytarelManageUsers"), ConsoleMenuBarItem).Extender)
            mnuSecurity.DropDownItems.Add(CType(Register.Item("SytarelManageBudgetUsers"), ConsoleMenuBarItem).Extender)
            mnuSecurity.DropDownItems.Add(CType(Register.Item("SytarelReportSecurity"), ConsoleMenuBarItem).Extender)
            mnuEdit.DropDownItems.Add(New ToolStripSeparator)
            mnuEdit.DropDownItems.Add(mnuSecurity)

            'FILTER SECTION USES COMBO
            mnuFilter = New System.Windows.Forms.ToolStripMenuItem
            ' The Filter submenu carries the menu's own combo box followed by the basic filter
            ' manager item.
            With mnuFilter
                .Name = "SytarelFilterMenu." & MenuStyle
                .Text = oAgora.Translate("@FILTER&")
            End With
            Register.Add(mnuFilter.Name, mnuFilter)
            mnuFilter.DropDownItems.Add(FilterCombo.Extender)
            mnuFilter.DropDownItems.Add(CType(Register.Item("SytarelFilterBasic"), ConsoleMenuBarItem).Extender)

            mnuEdit.DropDownItems.Add(mnuFilter)
            mnuEdit.DropDownItems.Add(New ToolStripSeparator)
            mnuEdit.DropDownItems.Add(CType(Register.Item("SytarelManageBalanceMethod.Menu"), ConsoleMenuBarItem).Extender)

            ToolStrip.Items.Add(mnuEdit)

            'ACTION
            mnuAction = New System.Windows.Forms.ToolStripMenuItem
            ' The Action menu holds validate, transfer and utilities first, then the
            ' dispatch-and-receive group, then backup and restore.
            With mnuAction
                .Name = "SytarelActionMenu." & MenuStyle
                .Text = oAgora.Translate("@ACTION_APPLY &A")
            End With
            Register.Add(mnuAction.Name, mnuAction)
            mnuAction.DropDownItems.Add(CType(Register.Item("SytarelValidateWorkbooks"), ConsoleMenuBarItem).Extender)
            mnuAction.DropDownItems.Add(CType(Register.Item("SytarelTransferWorkbooks"), ConsoleMenuBarItem).Extender)
            mnuAction.DropDownItems.Add(CType(Register.Item("SytarelWorkbookUtilities"), ConsoleMenuBarItem).Extender)

            ' The separator comes from the separator register by the same suffix. "Menu" gives
            ' "SytarelSeparatorDispatchAndReceive.Menu", whose visibility MenuSystemSecurityApply
            ' sets.
            mnuAction.DropDownItems.Add(CType(SytarelMain.SeparatorItemRegister(Me.ConnectionIndex)("SytarelSeparatorDispatchAndReceive." & MenuStyle), ToolStripSeparator))


            '18 B 33 ADDED THE DISPATCH
            mnuDispatch = New System.Windows.Forms.ToolStripMenuItem
            ' The Dispatch submenu sits inside Action; MenuSystemSecurityApply hides it by name.
            With mnuDispatch
                .Name = "SytarelDispatchMenu." & MenuStyle
                .Text = oAgora.Translate("@BGT_DISPATCH&")
            End With
            Register.Add(mnuDispatch.Name, mnuDispatch)
            mnuDispatch.DropDownItems.Add(CType(Register.Item("SytarelDispatchToFileSystem.Menu"), ConsoleMenuBarItem).Extender)
            mnuDispatch.DropDownItems.Add(CType(Register.Item("SytarelDispatchViaEmail.Menu"), ConsoleMenuBarItem).Extender)
            mnuDispatch.DropDownItems.Add(CType(Register.Item("SytarelReminder.Menu"), ConsoleMenuBarItem).Extender)

            mnuAction.DropDownItems.Add(mnuDispatch)
            mnuAction.DropDownItems.Add(CType(Register.Item("SytarelReceiveFromFileSystem"), ConsoleMenuBarItem).Extender)

            ' The backup separator comes from the separator register by the same suffix, so
            ' security can hide it with backup and restore.
            mnuAction.DropDownItems.Add(CType(SytarelMain.SeparatorItemRegister(Me.ConnectionIndex)("SytarelSeparatorBackupAndRestore." & MenuStyle), ToolStripSeparator))

            mnuAction.DropDownItems.Add(CType(Register.Item("SytarelBackup.Menu"), ConsoleMenuBarItem).Extender)
            mnuAction.DropDownItems.Add(CType(Register.Item("SytarelRestore.Menu"), ConsoleMenuBarItem).Extender)


            ToolStrip.Items.Add(mnuAction)

        Catch ex As Exception
            oAgora.Debug.Warning("Error building menu system", ex.Message)
            ' On failure the caller gets Nothing instead of a partly built strip.
            Return Nothing
        End Try
        Return ToolStrip
    End Function
    ''' <summary>
    ''' Rebuilds this connection node in place without redoing the once-off set-up. Inside a
    ''' transaction it saves the selected node's path and the expanded GUIDs, creates a new
    ''' instance, moves the panel handlers and the shared state to it, expands it with those GUIDs
    ''' and puts it into SytarelMain and the console tree at ConnectionIndex. It then reselects the
    ''' old node when it still exists, refreshes forms and commits; any exception rolls back.
    ''' </summary>
    Public Sub Reset(Optional ByVal IsForceMenuRebuild As Boolean = False)
        'DEBUG LOG
        oAgora.Debug.Log("ConnectionTreeItem", "Reset Start")

        Dim myAdmin As TreeItemConnection
        Dim myExpandedGuids() As String
        Dim myActiveNodeKey As String
        Dim myPanel As ucPanelSytarelMain

        'FORCE NEW PRODUCT PREFS
        oAgora.Fenteno.ProductFind(_FentenoProductCode)

        ' The transaction covers the whole rebuild and ends either in the commit near the end or
        ' in the rollback in the catch.
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Object)

        Try
            myActiveNodeKey = ""
            Try
                ' The full path of the selected tree node is used later to find and reselect the
                ' same node in the rebuilt tree; when it can't be read it stays empty.
                myActiveNodeKey = CType(oConsole.GetSelectedNode, TreeNode).FullPath 'Fullpath Bug Fix
            Catch ex As Exception
            End Try


            'Get all the currently expanded children of the current product.
            myExpandedGuids = Me.GetExpandedChildrenGuids
            ' Sorted for the binary search that SynchroniseChildrenFromDatabase performs while
            ' re-expanding.
            If myExpandedGuids IsNot Nothing Then
                Array.Sort(myExpandedGuids)
            End If

            ' A new item is built because Expand returns at once on an item whose
            ' _IsInitialised is set, so only a fresh instance re-runs it. ExpandCount is
            ' copied below, so the new item skips every once-off block (filter combos,
            ' handlers, GEM, menus, file monitor). It reuses the objects already stored in
            ' SytarelMain for this ConnectionIndex.
            myAdmin = New TreeItemConnection(Me.Text, Me.FentenoProductCode, Me.ConnectionIndex)

            Try
                ' The handlers stored events on this instance's layout arrays; they are moved to
                ' the new one, which receives those same arrays below.
                myPanel = CType(Me.ConsolePanel, ucPanelSytarelMain)

                ' A panel that is not ucPanelSytarelMain makes the cast throw, and detaching is
                ' skipped.
                RemoveHandler myPanel.spcMain.SplitterMoved, AddressOf myMainSplitterMoved
                RemoveHandler myPanel.spcBottomLeft.SplitterMoved, AddressOf myLeftSplitterMoved
                RemoveHandler myPanel.spcBottomRight.SplitterMoved, AddressOf myRightSplitterMoved

                RemoveHandler myPanel.lvInformation.ColumnWidthChanged, AddressOf myInformationColumnWidthChanged
                RemoveHandler myPanel.lvAudit.ColumnWidthChanged, AddressOf myAuditingColumnWidthChanged

                AddHandler myPanel.spcMain.SplitterMoved, AddressOf myAdmin.myMainSplitterMoved
                AddHandler myPanel.spcBottomLeft.SplitterMoved, AddressOf myAdmin.myLeftSplitterMoved
                AddHandler myPanel.spcBottomRight.SplitterMoved, AddressOf myAdmin.myRightSplitterMoved
                AddHandler myPanel.lvInformation.ColumnWidthChanged, AddressOf myAdmin.myInformationColumnWidthChanged
                AddHandler myPanel.lvAudit.ColumnWidthChanged, AddressOf myAdmin.myAuditingColumnWidthChanged

            Catch

            End Try

            ' Copying ExpandCount is what makes the new instance's Expand skip the once-off
            ' blocks; the objects they built stay in SytarelMain under the same ConnectionIndex.
            myAdmin.ExpandCount = Me.ExpandCount
            myAdmin.ConsolePanel = Me.ConsolePanel
            myAdmin.PanelImages = Me.PanelImages
            ' The command list, GEM command lists and strips are handed over as they are, so the
            ' new instance shows the same commands without rebuilding them.
            myAdmin.Commands = Me.Commands
            myAdmin._GemMainPanelCommands = Me._GemMainPanelCommands
            myAdmin._GemMainPanelCommandRegister = Me._GemMainPanelCommandRegister
            myAdmin.ConnectionMenuStrip = Me.ConnectionMenuStrip
            myAdmin.ConnectionContextMenuStrip = Me.ConnectionContextMenuStrip

            ' The new instance gets the same control references, so
            ' ConsoleUpdateSelectedObjectDetails keeps working before UpdateConsole runs for it.
            myAdmin._ConsolePanelInformation = Me._ConsolePanelInformation
            myAdmin._ConsolePanelNotes = Me._ConsolePanelNotes
            myAdmin._ConsolePanelAuditReport = Me._ConsolePanelAuditReport

            ' Arrays are reference types, so both instances share one set of layout arrays. These
            ' are set before Expand because GetExpandedChildrenGuids never returns Nothing, so the
            ' new Expand does not call RestoreDefaultValues.
            myAdmin._DefaultInformationColumnWidths = Me._DefaultInformationColumnWidths
            myAdmin._DefaultAuditColumnWidths = Me._DefaultAuditColumnWidths
            myAdmin._DefaultNotesColumnWidths = Me._DefaultNotesColumnWidths
            myAdmin._DefaultSplitterDistance = Me._DefaultSplitterDistance

            ' The monitor's handlers stay bound to the instance that created it. They keep
            ' working after the swap because Database resolves through SytarelMain by
            ' ConnectionIndex.
            myAdmin._FileMonitor = Me._FileMonitor


            myAdmin.IsIgnoreFilterPrompting = Me.IsIgnoreFilterPrompting
            myAdmin.DatabaseSchemaName = Me.DatabaseSchemaName
            ' The saved GUIDs make the new item re-expand the same budgets and their descendants.
            myAdmin.Expand(False, myExpandedGuids)

            'INSERT AND DISPLAY
            SytarelMain.ConnectionData(Me.ConnectionIndex) = myAdmin
            ' The connection's position among the console tree's children is taken to be its
            ' ConnectionIndex, so removing and inserting at that index replaces this item in
            ' place.
            ConsoleApplication.ConsoleTreeItem.ChildRemoveAt(Me.ConnectionIndex)
            ConsoleApplication.ConsoleTreeItem.ChildInsert(Me.ConnectionIndex, myAdmin)


            'force the panel update to reactivate the breaks
            myAdmin.IsForceMenuRebuild = IsForceMenuRebuild
            ' IsForceMenuRebuild is set before the tree update so the next UpdateConsole of the
            ' new instance builds a fresh ucPanelSytarelMain.
            oConsole.TreeUpdate()

            Dim myNode As ConsoleTreeItem = Nothing
            ' The saved path is looked up in the new tree; when nothing is found, for example
            ' because the node was deleted, the connection node itself is selected.
            If myActiveNodeKey <> "" Then myNode = oConsole.FindNode(myActiveNodeKey)
            If myNode Is Nothing Then
                oConsole.SetSelectedNode(myAdmin.Extender)
            Else
                oConsole.SetSelectedNode(myNode.Extender)
            End If

            ' Called on this old instance; its panel fields point at the same controls the new
            ' instance received.
            Me.ConsoleUpdateSelectedObjectDetails()

            If Not CutConsoleTreeItem Is Nothing Then
                If Not CutConsoleTreeItem.Extender Is Nothing Then CType(CutConsoleTreeItem.Extender, TreeNode).ForeColor = Color.Gray
            End If

            'Refresh everything so that row and row count values are reflexed
            Me.FormControllers.RefreshData()

            ' The commit runs only when every step above succeeded.
            oAgora.Fenteno.ConnectionCommit(Me.Object)

            ' Setting the time here lets UpdateConsole, which compares _LastDisplay before and
            ' after EnsureDisplayIsUpToDate, see that a reset happened and redraw the panel.
            _LastDisplay = Me.GetDateTime
            oConsole.StatusForm.Close()

            ' Forces a collection after the whole tree item and its children were replaced.
            System.GC.Collect()

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            ' Any exception rolls the transaction back; the log records only the exception
            ' message.
            oAgora.Fenteno.ConnectionRollback(Me.Object)
        End Try

        'DEBUG LOG
        oAgora.Debug.Log("ConnectionTreeItem", "Reset End")
    End Sub
    ''' <summary>
    ''' Gives all three filter combos the new list and keeps the menu combo's current text selected
    ''' when it is still in the list. Example: list "All", "Mine" with current text "Mine" selects
    ''' index 1; a text not in the list makes IndexOf return -1, which becomes index 0.
    ''' </summary>
    Public Sub SynchroniseFilterBasic(ByVal List As List(Of String))
        Dim myIndex As Integer

        myIndex = List.IndexOf(FilterComboMenu.Extender.Text)
        If myIndex <= -1 Then myIndex = 0
        If myIndex >= List.Count Then myIndex = 0

        'ASSIGN LIST TO REFRESH IF CHANGED
        'UTTERLY weird pointer bug means that you have to reset the list
        Me.FilterComboMenu.List = List
        Me.FilterComboToolbar.List = List
        Me.FilterComboPopup.List = List

        'LO-SER IS CHANGED SO RESET THE UI ITEMS
        Me.FilterComboMenu.Extender.Refresh(myIndex)

        Me.FilterComboToolbar.Extender.Refresh(myIndex)

        Me.FilterComboPopup.Extender.Refresh(myIndex)
    End Sub
    ''' <summary>
    ''' Same as the other overload, but the caller chooses the index selected in all three combos.
    ''' </summary>
    Public Sub SynchroniseFilterBasic(ByVal List As List(Of String), ByVal Index As Integer)

        'ASSIGN LIST TO REFRESH IF CHANGED
        'UTTERLY weird pointer bug means that you have to reset the list

        Me.FilterComboMenu.List = List
        Me.FilterComboToolbar.List = List
        Me.FilterComboPopup.List = List
        'LO-SER IS CHANGED SO RESET THE UI ITEMS
        Me.FilterComboMenu.Extender.Refresh(Index)

        Me.FilterComboToolbar.Extender.Refresh(Index)

        Me.FilterComboPopup.Extender.Refresh(Index)
    End Sub

    ''' <summary>
    ''' Remembered layout: three splitter distances, one information column width, three audit
    ''' column widths and one notes column width. RestoreDefaultValues sets them, the resize
    ''' handlers update them, UpdateConsole applies them and PersistDefaultValues saves them.
    ''' </summary>
    Private _DefaultSplitterDistance() As Integer
    Private _DefaultInformationColumnWidths() As Integer
    Private _DefaultAuditColumnWidths() As Integer
    Private _DefaultNotesColumnWidths() As Integer

    ''' <summary>
    ''' Fills the layout arrays with built-in values, then overwrites them from the string
    ''' PersistDefaultValues saved under this connection's key, and returns the saved expanded GUIDs
    ''' through Expands. Each section is read inside its own Try, so a bad or missing section keeps
    ''' the values already in place while the earlier sections' values survive.
    ''' </summary>
    Private Sub RestoreDefaultValues(ByRef Expands() As String)
        'These values are stored 1 per row as Primal Number, then following values as per Count
        'Order: expanded items, splitters (3 int), information (1 int), audit (3 int), notes (1 int)
        Dim SplitterCount As Integer = 0

        Dim TreeExpandIndex As Integer = 0
        Dim TreeExpandCount As Integer = 0

        Dim InformationColumnWidthCount As Integer = 0
        Dim AuditColumnWidthCount As Integer = 0
        Dim NotesColumnWidthCount As Integer = 0

        ' Built-in values used when nothing is stored or a section can't be read; the array sizes
        ' fix how many values each section can hold.
        _DefaultSplitterDistance = New Integer(2) {}
        _DefaultSplitterDistance(0) = 316
        _DefaultSplitterDistance(1) = 132
        _DefaultSplitterDistance(2) = 119

        _DefaultInformationColumnWidths = New Integer() {98}

        _DefaultAuditColumnWidths = New Integer() {122, 232, 65}

        _DefaultNotesColumnWidths = New Integer() {98}
        ' The key combines the fixed text with the engine connection index, so each connection
        ' keeps its own layout within the SYTAREL group.
        Dim myDefault As String = oAgora.Client.GetValue(Me.ProjectClientGroup, "wmConnectionDefaults" & Me._AlchemyConnectionIndex.ToString)

        If Not myDefault = "" Then
            Try
                ' Example of a stored value with two expanded budgets A and B and the built-in
                ' sizes, one value per line: 2, A, B, 3, 316, 132, 119, 1, 98, 3, 122, 232, 65, 1,
                ' 98. TreeExpandIndex steps through these lines in that order.
                Dim mySplit() As String = myDefault.Split(Chr(10))

                Try
                    ' A first line that isn't a number makes the whole string count as a plain
                    ' list of GUIDs, one per line, and the rest of the layout keeps the built-in
                    ' values.
                    TreeExpandCount = CInt(mySplit(0))
                Catch
                    Expands = myDefault.Split(Chr(10))
                    Exit Sub
                End Try
                TreeExpandIndex += 1

                'READ DEFAULT VALUES
                Try
                    ' A count of 0 gives an empty array. When nothing was expanded at save time
                    ' the stored count is 1 with an empty line, giving a one-element array that
                    ' matches no budget.
                    ReDim Expands(TreeExpandCount - 1)
                    For a As Integer = 0 To TreeExpandCount - 1
                        Expands(a) = mySplit(TreeExpandIndex)
                        TreeExpandIndex += 1
                    Next

                    ' The stored splitter count decides how many values are read; a count above
                    ' three makes the write past the array's end throw into this section's catch.
                    SplitterCount = CInt(mySplit(TreeExpandIndex))
                    TreeExpandIndex += 1

                    For a As Integer = 0 To SplitterCount - 1
                        Me._DefaultSplitterDistance(a) = CInt(mySplit(TreeExpandIndex))
                        TreeExpandIndex += 1
                    Next

                Catch
                End Try
                'END READ DEFAULT VALUES

                'READ FORM INFORMATION VALUES
                Try
                    ' Information widths follow the splitters; the count read here is 1 in every
                    ' string PersistDefaultValues writes.
                    InformationColumnWidthCount = CInt(mySplit(TreeExpandIndex))
                    TreeExpandIndex += 1

                    For a As Integer = 0 To InformationColumnWidthCount - 1
                        Me._DefaultInformationColumnWidths(a) = CInt(mySplit(TreeExpandIndex))
                        TreeExpandIndex += 1
                    Next
                Catch
                End Try

                Try
                    ' Audit widths come next, three of them in every string PersistDefaultValues
                    ' writes.
                    AuditColumnWidthCount = CInt(mySplit(TreeExpandIndex))
                    TreeExpandIndex += 1

                    For a As Integer = 0 To AuditColumnWidthCount - 1
                        Me._DefaultAuditColumnWidths(a) = CInt(mySplit(TreeExpandIndex))
                        TreeExpandIndex += 1
                    Next
                Catch
                End Try

                Try
                    ' Notes widths are last, one of them in every string PersistDefaultValues
                    ' writes.
                    NotesColumnWidthCount = CInt(mySplit(TreeExpandIndex))
                    TreeExpandIndex += 1

                    For a As Integer = 0 To NotesColumnWidthCount - 1
                        Me._DefaultNotesColumnWidths(a) = CInt(mySplit(TreeExpandIndex))
                        TreeExpandIndex += 1
                    Next
                Catch
                End Try
                'READ FORM INFORMATION VALUES

            Catch

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Writes the layout and the sorted expanded GUIDs in the line-feed format RestoreDefaultValues
    ''' reads. It does nothing before the first successful expand, when the layout arrays may not
    ''' exist yet.
    ''' </summary>
    Public Sub PersistDefaultValues()
        'Store the current state (its state).
        If Not Me._IsInitialised Then Exit Sub
        ' The array always has at least one element. With nothing expanded it holds a single
        ' Nothing, so the count written is 1 followed by an empty line.
        Dim myProducts() As String = Me.GetExpandedChildrenGuids()

        If Not myProducts Is Nothing Then Array.Sort(myProducts)
        Dim OutStr As New StringBuilder

        'WRITE GBMBUDGET SETTINGS
        OutStr.Append(myProducts.Length.ToString & vbLf)
        ' Line feeds go between GUIDs only; the line feed before the splitter count closes the
        ' last one.
        For a As Integer = 0 To myProducts.Length - 1
            If Not a = 0 Then OutStr.Append(Chr(10))
            OutStr.Append(myProducts(a))
        Next

        'WRITE ENVIRONMENT SETTINGS
        OutStr.Append(vbLf & _DefaultSplitterCount.ToString & vbLf)
        ' Exactly three distances are written to match the count just written from
        ' _DefaultSplitterCount.
        OutStr.Append(_DefaultSplitterDistance(0).ToString & vbLf)
        OutStr.Append(_DefaultSplitterDistance(1).ToString & vbLf)
        OutStr.Append(_DefaultSplitterDistance(2).ToString & vbLf)

        'WRITE FILE INFORMATION SETTINGS
        OutStr.Append("1" & vbLf)
        ' Counts for the column sections are written as literals that match the array sizes set in
        ' RestoreDefaultValues.
        OutStr.Append(_DefaultInformationColumnWidths(0) & vbLf)



        'WRITE AUDIT REPORT SETTINGS
        OutStr.Append("3" & vbLf)
        OutStr.Append(_DefaultAuditColumnWidths(0) & vbLf)
        OutStr.Append(_DefaultAuditColumnWidths(1) & vbLf)
        OutStr.Append(_DefaultAuditColumnWidths(2) & vbLf)

        'WRITE NOTES SETTINGS
        OutStr.Append("1" & vbLf)
        OutStr.Append(_DefaultNotesColumnWidths(0) & vbLf)

        Try
            ' A failure to store is reported as a diagnostic only; the layout kept in memory is
            ' unaffected.
            oAgora.Client.SetValue(Me.ProjectClientGroup, "wmConnectionDefaults" & Me._AlchemyConnectionIndex.ToString, OutStr.ToString)

        Catch ex As Exception

            oNeedle.Debug.Diagnostic(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Records the main splitter's new distance unless code is moving it; the three splitter
    ''' handlers write slots 0, 1 and 2 in the order UpdateConsole applies them.
    ''' </summary>
    Private Sub myMainSplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs)
        If Me._IsIgnoreEvents Then Exit Sub
        Me._DefaultSplitterDistance(0) = CType(sender, System.Windows.Forms.SplitContainer).SplitterDistance
    End Sub
    Private Sub myLeftSplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        If Me._IsIgnoreEvents Then Exit Sub
        Me._DefaultSplitterDistance(1) = CType(sender, System.Windows.Forms.SplitContainer).SplitterDistance
    End Sub
    Private Sub myRightSplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        If Me._IsIgnoreEvents Then Exit Sub
        Me._DefaultSplitterDistance(2) = CType(sender, System.Windows.Forms.SplitContainer).SplitterDistance
    End Sub
    ''' <summary>
    ''' Stores the first information column's width after a user resize; only column 0 is
    ''' remembered.
    ''' </summary>
    Private Sub myInformationColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        If Me._IsIgnoreEvents Then Exit Sub

        Me._DefaultInformationColumnWidths(0) = CType(sender, System.Windows.Forms.ListView).Columns.Item(0).Width

    End Sub
    ''' <summary>
    ''' Any resize of the audit list stores all three column widths, whichever column changed.
    ''' </summary>
    Private Sub myAuditingColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        If Me._IsIgnoreEvents Then Exit Sub
        With CType(sender, System.Windows.Forms.ListView)
            Me._DefaultAuditColumnWidths(0) = .Columns.Item(0).Width
            Me._DefaultAuditColumnWidths(1) = .Columns.Item(1).Width
            Me._DefaultAuditColumnWidths(2) = .Columns.Item(2).Width
        End With
    End Sub
    Private Sub myNotesColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        If Me._IsIgnoreEvents Then Exit Sub
        Me._DefaultNotesColumnWidths(0) = CType(sender, System.Windows.Forms.ListView).Columns.Item(0).Width
    End Sub
    ''' <summary>
    ''' Handler for the notes grid's width event. Only a change whose first affected column is 0
    ''' updates the stored width, read from the grid and converted with CInt; ColumnFix runs after
    ''' every change that is not ignored.
    ''' </summary>
    Private Sub myNotesColumnWidthChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs)
        If Me._IsIgnoreEvents Then Exit Sub
        Dim myExtents As FarPoint.Win.Spread.ColumnWidthChangeExtents
        myExtents = CType(e.ColumnList(0), FarPoint.Win.Spread.ColumnWidthChangeExtents)
        If myExtents.FirstColumn = 0 Then Me._DefaultNotesColumnWidths(0) = CInt(_ConsolePanelNotes.Columns(0).Width)
        _ConsolePanelNotes.ColumnFix()
    End Sub
    ''' <summary>
    ''' Returns False while system messages are pending. Otherwise it compares the LastDisplayChange
    ''' record with _LastDisplay and, when the record is newer, re-evaluates the filter and resets
    ''' the node, then returns True. The application mutex is held for the whole check and released
    ''' in Finally.
    ''' </summary>
    Public Function EnsureDisplayIsUpToDate() As Boolean
        Dim myPanel As ucPanelSytarelMain = Nothing
        Try
            ' The cast fails while ConsolePanel is still the ucPanelList; myPanel then stays
            ' Nothing and the icon panel is not muted.
            myPanel = CType(Me.ConsolePanel, ucPanelSytarelMain)
            myPanel.IconPanel.IsIgnoreEvents = True
        Catch

        End Try

        ' Tree events are suppressed during the check, as Reset may rebuild the whole tree under
        ' this node.
        oConsole.TreeIgnoreEvents(True)


        Try
            'Ensure that the tables don't get in a duelling import/export
            SytarelMain.MutexSytarelApplication.WaitOne() ' Before export (to database)

            ' Any style other than None counts as pending messages and makes the caller skip the
            ' panel update.
            If Me.Database.TableHandlers.SystemMessage.CheckForSystemMessages() <> VbmSystemMessageStyle.None Then
                EnsureDisplayIsUpToDate = False
            Else
                ' Without a LastDisplayChange record the display is taken as current and nothing
                ' is reset.
                Dim myItem As VbmSystemItem = Me.Database.TableHandlers.System.Find("LastDisplayChange")
                If myItem Is Nothing Then
                    EnsureDisplayIsUpToDate = True
                Else

                    ' The stored value is read with an explicit pattern, while
                    ' WriteSynchronisationRecord writes with DatabaseHandlerSystem.DateFormat; the
                    ' two must describe the same layout for the comparison to work.
                    Dim myChange As Date = Me.Database.TableHandlers.System.ConvertStringToDate(myItem.Value, "yyyyMMdd HHmmssfff") 'RBS30 Change date format
                    ' Any write of LastDisplayChange after this item's last rebuild, by this
                    ' client or another, triggers the reset.
                    If myChange > _LastDisplay Then
                        'Filter the live state and then rebuild menu
                        'This fixes situation where a new budget is not sorted into its correct place in A-Z tree
                        Me.Filter.Evaluate()
                        ' Reset replaces this instance in the tree and updates _LastDisplay, which
                        ' the caller UpdateConsole detects.
                        Me.Reset()
                        oConsole.StatusForm.Close()
                    End If

                    EnsureDisplayIsUpToDate = True
                End If
            End If

            Try
                myPanel.IconPanel.IsIgnoreEvents = False
            Catch ex As Exception
            End Try

            oConsole.TreeIgnoreEvents(False)
        Finally
            ' The mutex is released on every path, including a return of False or an exception.
            SytarelMain.MutexSytarelApplication.ReleaseMutex()
        End Try

    End Function
    ''' <summary>
    ''' Writes the current time as the LastDisplayChange record, returning whatever WriteSafe
    ''' returns, or False on an exception. Every item whose _LastDisplay is older, this one
    ''' included, resets on its next EnsureDisplayIsUpToDate.
    ''' </summary>
    Public Function WriteSynchronisationRecord() As Boolean
        Dim myItem As VbmSystemItem
        Try
            myItem = New VbmSystemItem
            myItem.Name = "LastDisplayChange"
            myItem.Value = Me.GetDateTime.ToString(DatabaseHandlerSystem.DateFormat)
            Return Me.Database.TableHandlers.System.WriteSafe(myItem)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The time is asked of oAgora.Fenteno through this connection's object rather than the local
    ''' clock. On failure it logs a warning and returns Nothing, which for a Date is the type's
    ''' default value.
    ''' </summary>
    Public Function GetDateTime() As DateTime
        Try
            Return oAgora.Fenteno.GetDateTime(Me.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Read-only view of whether Expand has completed successfully on this instance.
    ''' </summary>
    Friend ReadOnly Property IsInitialised As Boolean
        Get
            Return _IsInitialised
        End Get
    End Property

    ''' <summary>
    ''' Runs BudgetObjectGuidHeirarchyGet for each child GUID and appends each child's subtree to
    ''' Result; children that can't be resolved add nothing.
    ''' </summary>
    Private Sub BudgetObjectGuidHeirarchyGetHelper(ByVal ChildGuids As List(Of String), ByRef Result As List(Of String))
        Dim HeirarchyGuids As New List(Of String)

        For i As Integer = 0 To ChildGuids.Count - 1
            If Me.BudgetObjectGuidHeirarchyGet(ChildGuids.Item(i), HeirarchyGuids) Then Result.AddRange(HeirarchyGuids)
        Next i
    End Sub
    ''' <summary>
    ''' Collects the start GUID followed by its descendants, depth first. A budget adds its groups
    ''' and each group's subtree; a group adds its sub-groups, then its workbooks; a workbook adds
    ''' only itself. Example: budget B holding group G with workbook W gives B, G, W.
    ''' </summary>
    Public Function BudgetObjectGuidHeirarchyGet(ByVal StartGuid As String, ByRef Result As List(Of String)) As Boolean
        Dim AncestorGuids As New List(Of String)
        Dim myBudget As SytarelBudgetObject

        ' A missing or empty GUID fails at once and leaves Result untouched.
        If StartGuid Is Nothing Then Return False
        If StartGuid = "" Then Return False

        myBudget = Me.BudgetObjectFindByGuid(StartGuid)
        If myBudget.Object Is Nothing Then Return False

        AncestorGuids.Add(myBudget.Guid)

        Select Case myBudget.Style
            Case VbmBudgetObjectStyle.Budget
                Me.BudgetObjectGuidHeirarchyGetHelper(Me.Database.TableHandlers.BudgetGroup.FindGuidListByParentGuid(myBudget.Guid), AncestorGuids)

            Case VbmBudgetObjectStyle.Group
                'Do a recursive lookup.
                Me.BudgetObjectGuidHeirarchyGetHelper(Me.Database.TableHandlers.BudgetGroup.FindGuidListByParentGuid(myBudget.Guid), AncestorGuids)
                Me.BudgetObjectGuidHeirarchyGetHelper(Me.Database.TableHandlers.BudgetFileWorkbookFile.FindGuidArrayByParentGuid(myBudget.Guid), AncestorGuids)
        End Select

        ' Result is replaced only on success, so a False return leaves the caller's list as it
        ' was.
        Result = AncestorGuids

        Return True
    End Function
    ''' <summary>
    ''' Object form of BudgetObjectGuidHeirarchyGetHelper: each child's subtree of
    ''' SytarelBudgetObjects is appended to Result.
    ''' </summary>
    Private Sub BudgetObjectHeirarchyGetHelper(ByVal ChildGuids As List(Of String), ByRef Result As List(Of SytarelBudgetObject))
        Dim HeirarchyList As New List(Of SytarelBudgetObject)

        For i As Integer = 0 To ChildGuids.Count - 1
            If Me.BudgetObjectHeirarchyGet(ChildGuids.Item(i), HeirarchyList) Then Result.AddRange(HeirarchyList)
        Next i
    End Sub

    ''' <summary>
    ''' Returns the chain from the start object up to its budget, start first. Example: workbook W
    ''' in group G2 inside group G1 of budget B gives W, G2, G1, B. Result is replaced only when the
    ''' whole chain resolves.
    ''' </summary>
    Public Function BudgetObjectGuidAncestryGet(ByVal StartGuid As String, ByRef Result As List(Of String)) As Boolean
        Dim List As New List(Of String)

        If StartGuid Is Nothing Then Return False
        If StartGuid = "" Then Return False

        If Not Me.BudgetObjectGuidAncestryGetHelper(StartGuid, List) Then Return False

        Result = List

        Return True
    End Function
    Private Function BudgetObjectGuidAncestryGetHelper(ByVal StartGuid As String, ByRef Result As List(Of String)) As Boolean
        Dim myBudget As SytarelBudgetObject

        myBudget = Me.BudgetObjectFindByGuid(StartGuid)
        If myBudget.Object Is Nothing Then Return False

        Result.Add(myBudget.Guid)

        Select Case myBudget.Style
            Case VbmBudgetObjectStyle.Budget
                Return True

            Case Else
                ' Each step moves to ParentGuid until a budget ends the recursion; a step whose
                ' object comes back empty returns False for the whole chain.
                Return Me.BudgetObjectGuidAncestryGetHelper(myBudget.ParentGuid, Result)
        End Select
    End Function

    ''' <summary>
    ''' Looks the GUID up in budgets, then groups, then workbook files, then stored files, and wraps
    ''' the first hit. A GUID found in none logs a warning and returns Nothing.
    ''' </summary>
    Public Function BudgetObjectFindByGuid(ByVal Guid As String) As SytarelBudgetObject
        'Classes hidden in a enumeration (TV)
        Dim myObject As Object

        myObject = Me.Database.TableHandlers.Budget.FindByGuid(Guid)
        If myObject Is Nothing Then
            myObject = Me.Database.TableHandlers.BudgetGroup.FindByGuid(Guid)
            If myObject Is Nothing Then
                myObject = Me.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Guid)
                If myObject Is Nothing Then
                    myObject = Me.Database.TableHandlers.BudgetFileStoredFile.FindByGuid(Guid)
                    If myObject Is Nothing Then
                        oAgora.Debug.Warning("Can't find Guid", Guid)
                        Return Nothing
                    End If
                End If
            End If
        End If
        Return New SytarelBudgetObject(myObject)
    End Function

    ''' <summary>
    ''' Object form of BudgetObjectGuidHeirarchyGet: the start object first, then its descendants
    ''' depth first, with the same rules per style.
    ''' </summary>
    Public Function BudgetObjectHeirarchyGet(ByVal StartGuid As String, ByRef Result As List(Of SytarelBudgetObject)) As Boolean
        Dim List As New List(Of SytarelBudgetObject)
        Dim myBudget As SytarelBudgetObject

        If StartGuid Is Nothing Then Return False
        If StartGuid = "" Then Return False

        myBudget = Me.BudgetObjectFindByGuid(StartGuid)
        If myBudget.Object Is Nothing Then Return False

        List.Add(myBudget)

        'CREATE ARRAY TO RECEIVE PRODUCTS
        Dim Ar As New ArrayList

        ' Only budgets and groups have descendants here; a workbook's result holds just the
        ' workbook.
        Select Case myBudget.Style
            Case VbmBudgetObjectStyle.Budget
                'FIND GROUPS LINKED TO PRODUCT(BUDGET)
                Me.BudgetObjectHeirarchyGetHelper(Me.Database.TableHandlers.BudgetGroup.FindGuidListByParentGuid(myBudget.Guid), List)

            Case VbmBudgetObjectStyle.Group
                'FIND GROUPS LINKED TO PRODUCT(BUDGET)
                Me.BudgetObjectHeirarchyGetHelper(Me.Database.TableHandlers.BudgetGroup.FindGuidListByParentGuid(myBudget.Guid), List)
                'FIND ALL FILES LINKED TO GROUP OBJECT
                'CREATE ARRAY TO RECEIVE WORKBOOK FILES
                Me.BudgetObjectHeirarchyGetHelper(Me.Database.TableHandlers.BudgetFileWorkbookFile.FindGuidArrayByParentGuid(myBudget.Guid), List)

            Case VbmBudgetObjectStyle.Workbook
                'allow for workbook
        End Select

        'NOW CHANGE ARRAY OF DB FILES TO PRODUCT ARRAY TO RETURN VALUES
        Result = List

        Return True
    End Function

    ''' <summary>
    ''' Runs BudgetObjectSiblingsGet and keeps only the GUIDs in the same order, start object first;
    ''' Result is replaced only on success.
    ''' </summary>
    Public Function BudgetObjectGuidSiblingsGet(ByVal StartGuid As String, ByRef Result As List(Of String)) As Boolean
        Dim List As New List(Of SytarelBudgetObject)

        If Not Me.BudgetObjectSiblingsGet(StartGuid, List) Then Return False

        Dim GuidList As New List(Of String)
        For i As Integer = 0 To List.Count - 1
            GuidList.Add(List(i).Guid)
        Next

        Result = GuidList
        Return True
    End Function

    ''' <summary>
    ''' Returns the start object followed by every other object under the same parent. For a budget
    ''' that is every other budget in the manager list; for a group or workbook it is every other
    ''' group and workbook under the same parent, so a group's siblings include the workbooks beside
    ''' it.
    ''' </summary>
    Public Function BudgetObjectSiblingsGet(ByVal StartGuid As String, ByRef Result As List(Of SytarelBudgetObject)) As Boolean
        Dim List As New List(Of SytarelBudgetObject)
        Dim myBudget As SytarelBudgetObject

        If StartGuid Is Nothing Then Return False
        If StartGuid = "" Then Return False

        myBudget = Me.BudgetObjectFindByGuid(StartGuid)
        If myBudget.Object Is Nothing Then Return False

        List.Add(myBudget)

        'CREATE ARRAY TO RECEIVE PRODUCTS
        Dim Ar As New ArrayList
        Dim bros As New List(Of VbmBudgetItem)
        Dim groups As New List(Of VbmBudgetGroupItem)
        Dim parentguid As String
        Dim workbooks As New List(Of VbmBudgetFileItemHelperWorkbook)

        Select Case myBudget.Style
            ' Budgets have no parent here, so every other budget from the manager list counts as a
            ' sibling.
            Case VbmBudgetObjectStyle.Budget
                'Find all the other children of the same parent
                'FIND ALL BUDGETS
                bros = Connection.Database.TableHandlers.Budget.FindListForManager
                For i As Integer = 0 To bros.Count - 1
                    If Not bros.Item(i).Guid = StartGuid Then

                        List.Add(New SytarelBudgetObject(bros.Item(i)))
                    End If
                Next
            Case VbmBudgetObjectStyle.Group, VbmBudgetObjectStyle.Workbook
                'Find all the other children of the same parent
                parentguid = ""
                Select Case myBudget.Style
                    Case VbmBudgetObjectStyle.Group
                        ' A group's parent comes from its ParentGuid, a workbook's from its file's
                        ' BudgetGroupGuid; both then search the same parent.
                        parentguid = Me.Database.TableHandlers.BudgetGroup.FindByGuid(StartGuid).ParentGuid
                    Case VbmBudgetObjectStyle.Workbook
                        parentguid = Me.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(StartGuid).File.BudgetGroupGuid
                End Select

                'FIND ALL RELATED GROUPS
                groups = Connection.Database.TableHandlers.BudgetGroup.FindListByParentGuid(parentguid)
                ' Groups come before workbooks in the result, each set in the order the table
                ' handler returns it.
                For i As Integer = 0 To groups.Count - 1
                    If Not groups.Item(i).Guid = StartGuid Then
                        List.Add(New SytarelBudgetObject(groups.Item(i)))
                    End If
                Next

                'FIND ALL WORKBOOKS
                workbooks = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindListByParentGuid(parentguid)
                ' Workbooks are compared on their file's GUID, the one used as the start GUID.
                For i As Integer = 0 To workbooks.Count - 1
                    If Not workbooks.Item(i).File.Guid = StartGuid Then
                        List.Add(New SytarelBudgetObject(workbooks.Item(i)))
                    End If
                Next

        End Select

        'NOW CHANGE ARRAY OF DB FILES TO PRODUCT ARRAY TO RETURN VALUES
        Result = List

        Return True
    End Function
    ''' <summary>
    ''' Joins names from the budget down with backslashes. Example: workbook W in group G of budget
    ''' B gives B\G\W; a nested group adds one more level. Any other style returns an empty string.
    ''' </summary>
    Public Function BudgetObjectFullPathGet(ByVal Guid As String) As String
        Dim myObject As SytarelBudgetObject

        myObject = Me.BudgetObjectFindByGuid(Guid)

        Select Case myObject.Style
            Case VbmBudgetObjectStyle.Budget
                Return myObject.Name

            Case VbmBudgetObjectStyle.Group
                Return Me.BudgetObjectFullPathGet(Me.Database.TableHandlers.BudgetGroup.FindByGuid(Guid).ParentGuid) & "\" & myObject.Name

            Case VbmBudgetObjectStyle.Workbook
                Return Me.BudgetObjectFullPathGet(Me.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Guid).File.BudgetGroupGuid) & "\" & myObject.Name

            Case Else
                Return ""

        End Select
    End Function

    ''' <summary>
    ''' The connection node's information list has a single row: the translated transfer-method
    ''' label and the name of the current post-transfer method.
    ''' </summary>
    Public Sub UpdateInformation(ByRef lv As ListView) Implements IConsoleUpdateable.UpdateInformation
        Dim ConsoleLvItem As New ListViewItem
        lv.Items.Clear()

        ' The index was checked against the method list by ValidateConfigurationFile during the
        ' last expand.
        Dim myMethod As FentenoConfigurationPostTransferMethod = _
                _FentenoConfiguration.PostTransferMethods(_FentenoConfiguration.PostTransferMethodCurrentIndex)

        ConsoleLvItem = lv.Items.Add(oAgora.Translate("@TRANSFER_METH"))
        ConsoleLvItem.SubItems.Add(_FentenoConfiguration.ConvertFentenoConfigurationPostTransferMethodToString(myMethod))

    End Sub

    ''' <summary>
    ''' The three fields point at controls inside the current ucPanelSytarelMain; UpdateConsole
    ''' reassigns them whenever it uses a panel and Reset copies them to the new instance.
    ''' </summary>
    Private _ConsolePanelInformation As ListView = Nothing ' A link to the form's listview panel in Console
    Private _ConsolePanelAuditReport As ListView = Nothing ' A link to the form's listview panel in Console
    Private _ConsolePanelNotes As ucNotesEditor = Nothing ' A link to the form's notes panel in Console

    ''' <summary>
    ''' Fills the information and audit lists from whatever tree item is selected, through
    ''' IConsoleUpdateable, and hides each list that ends up empty. Each list has its own Try, so a
    ''' failure in one doesn't stop the other; a selected item that isn't IConsoleUpdateable leaves
    ''' both lists untouched.
    ''' </summary>
    Public Sub ConsoleUpdateSelectedObjectDetails()
        Dim myObject As IConsoleUpdateable
        Dim myPanel As ucPanelSytarelMain

        Try
            myObject = CType(oConsole.GetSelectedNode.ConsoleTreeItemGet, IConsoleUpdateable)
            myPanel = CType(Me.ConsolePanel, ucPanelSytarelMain)

            Try
                ' Cleared before the call so an item that adds nothing leaves an empty, hidden
                ' list.
                _ConsolePanelInformation.Items.Clear()
                myObject.UpdateInformation(_ConsolePanelInformation)
                _ConsolePanelInformation.Visible = Not (_ConsolePanelInformation.Items.Count = 0)
            Catch

            End Try

            ' Same pattern for the audit list; for the connection node itself UpdateAuditReport
            ' adds nothing, so the list is hidden.
            Try
                _ConsolePanelAuditReport.Items.Clear()
                myObject.UpdateAuditReport(_ConsolePanelAuditReport)
                _ConsolePanelAuditReport.Visible = Not (_ConsolePanelAuditReport.Items.Count = 0)
            Catch

            End Try


        Catch

        End Try

    End Sub
    ''' <summary>
    ''' The connection node contributes no audit rows, which makes
    ''' ConsoleUpdateSelectedObjectDetails hide the audit list while it is selected.
    ''' </summary>
    Public Sub UpdateAuditReport(ByRef lv As ListView) Implements IConsoleUpdateable.UpdateAuditReport
    End Sub
    ''' <summary>
    ''' Leaves the node open but empty: children and commands are removed and the message is
    ''' appended to the node text, for example "Sales" becomes "Sales (message)". The tree and the
    ''' node are then redrawn.
    ''' </summary>
    Private Sub Disconnect(ByVal Message As String)
        Me.ChildClear()
        Me.IsExpanded = True
        Me.Commands.Clear()
        Me.Text = Me.Text & " (" & Message & ")"
        oConsole.TreeUpdate()
        Me.Extender.RefreshExtender()

    End Sub
    ''' <summary>
    ''' Deletes the temporary file of each closed entry. A failed delete is logged and the loop
    ''' moves on to the next file.
    ''' </summary>
    Public Sub FileCloseDetected(ByVal ClosedList As List(Of FileMonitorItem))
        'SHOULD A FILE BE CLOSED WE ARE QUITE COMFORTABLE TO REMOVE THE TEMP FILE.
        'FILES ARE DISPOSED AT CONNECTION CLOSE SO ARE LAID ON DISC UNTIL SHUTDOWN
        For i As Integer = 0 To ClosedList.Count - 1
            Try
                System.IO.File.Delete(ClosedList(i).FilePath)
            Catch ex As Exception
                oAgora.Debug.Warning("Can't remove temporary file", ex.Message)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Writes each changed file back through the StoredFile table handler; each failure is logged
    ''' and the remaining files are still processed.
    ''' </summary>
    Public Sub FileUpdateDetected(ByVal UpdatedList As List(Of FileMonitorItem))
        'IF DETECTED THAT A FILE BECOMES UPDATED?
        For i As Integer = 0 To UpdatedList.Count - 1
            Try
                Me.Database.TableHandlers.StoredFile.Update(UpdatedList.Item(i))
            Catch ex As Exception
                oAgora.Debug.Warning("Can't update stored file", ex.Message)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Lets the active GEM module set Visible on its own main-panel commands for the current user,
    ''' then copies each flag to the wrapper at the same index. Both lists come from the first
    ''' expand and have the same length and order.
    ''' </summary>
    Private Sub GemMainPanelSecurityApply()
        Dim myUser As VbmUser = Me.Filter.CurrentUser
        Dim isUserRootAdmin As Boolean = oAgora.User.ProfileGrantsAccessTo(myUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER)

        Me.GEM.Active.MainPanelSecurityApply(_GemMainPanelCommands, Me.Filter.CurrentUser, isUserRootAdmin)

        'REFRESH THE SECURITY
        For i As Integer = 0 To _GemMainPanelCommands.Count - 1
            _GemMainPanelCommandRegister.Item(i).Visible = _GemMainPanelCommands.Item(i).Visible
        Next
    End Sub
    ''' <summary>
    ''' Reads the whole file into memory and returns it compressed; any error is logged and Nothing
    ''' returned.
    ''' </summary>
    Public Function GrabCompressedFileImage(ByVal FilePath As String) As Byte()

        Try
            GrabCompressedFileImage = Xceed.Compression.QuickCompression.Compress(oNeedle.FileToByteArray(FilePath))
        Catch ex As Exception
            oAgora.Debug.Warning("Error getting file", ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' A task name not listed leaves the result False. SytarelMain.AutomationLog and AutomationTask
    ''' are replaced on every call.
    ''' </summary>
    Public Function AutomationTaskProcess(ByVal Task As VbmAutomationTask, ByRef Log As List(Of String)) As Boolean

        ' A new log list and the task are stored in SytarelMain before the command runs.
        SytarelMain.AutomationLog = New List(Of String)
        SytarelMain.AutomationTask = Task

        Try

            Try
                ' The result is whatever the matching command's Execute returns; a name matching
                ' none of these cases leaves the result False.
                Select Case Task.Name
                    Case "RecalculateAll"
                        Dim myCommand As New CommandAutomateRecalculateAllFormulas(Me.ConnectionIndex)
                        AutomationTaskProcess = myCommand.Execute

                    Case "RecalculateNonXL"
                        Dim myCommand As New CommandAutomateRecalculateNonXLFormulas(Me.ConnectionIndex)
                        AutomationTaskProcess = myCommand.Execute

                    Case "RecalculateXL"
                        Dim myCommand As New CommandAutomateRecalculateXLFormulas(Me.ConnectionIndex)
                        AutomationTaskProcess = myCommand.Execute

                    Case "Validate"
                        Dim myCommand As New CommandAutomateManageValidation(Me.ConnectionIndex)
                        AutomationTaskProcess = myCommand.Execute

                    Case "Transfer"
                        Dim myCommand As New CommandAutomateManageTransfer(Me.ConnectionIndex)
                        AutomationTaskProcess = myCommand.Execute

                End Select
            Catch ex As Exception
                SytarelMain.AutomationLog.Add("Unhandled error during automation")
                SytarelMain.AutomationLog.Add(ex.Message)
                Return False

            End Try
        Finally
            ' Runs on every exit, including the Return False after an exception, so the caller
            ' always receives the log, with the two error lines when an exception occurred.
            Log = SytarelMain.AutomationLog
        End Try
    End Function


End Class
