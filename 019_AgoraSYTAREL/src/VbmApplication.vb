Imports System.ComponentModel
Imports Agora.Console
Imports Agora.Engine
Imports Agora.Needle
Imports System.Drawing.Icon
Imports System.IO
Imports Agora.Common
Imports System.Threading

Public Class VbmApplication

    Inherits ConsoleApplication

    ''' <summary>
    ''' The console creates the application by its type name; it registers as SYTAREL, the name
    ''' its setup file detail gives.
    ''' </summary>
    Public Sub New()
        ' The base constructor registers the name SYTAREL. oAgora is read from oNeedle, so oNeedle
        ' must be created first. Every other member relies on these three handles.
        MyBase.New("SYTAREL")
        ' SYTAREL's Needle with its Agora facade, and the handler of the Excel that its logon attaches to.
        oNeedle = New Main
        oAgora = oNeedle.Agora
        oExcel = New ExcelHandler
    End Sub

    ''' <summary>
    ''' Set True only at the end of a successful LogOnToAgora, and set back to False by Logoff.
    ''' IsLoggedOn reports it.
    ''' </summary>
    Dim _IsLoggedOn As Boolean
    ''' <summary>
    ''' Text that Message returns to the console panel. LogOnToAgora fills it when the serialisation
    ''' check fails.
    ''' </summary>
    Dim _Message As String
    ''' <summary>
    ''' InitialiseMenu passes this strip to the console's GenerateDefaultMenuStrip and then walks
    ''' its items, so it must hold the default items by that point.
    ''' </summary>
    Friend ConnectionMenuStrip As MenuStrip
    Dim _BackgroundWorkerTreeUpdate As BackgroundWorker
    ''' <summary>
    ''' Polled by the tree-update worker. ConsoleTreeUpdate sets it, and the completion handler
    ''' clears it just before the scan runs.
    ''' </summary>
    Dim _IsReadyForTreeUpdate As Boolean
    ''' <summary>
    ''' Built by AutomationTaskDetailPass. TreeNodePopulate reads it while automating, and
    ''' AutomationTaskProcess reads it too, so AutomationTaskDetailPass must run before either of
    ''' them.
    ''' </summary>
    Dim _AutomationTaskList As VbmAutomationTaskList
    Dim _workbookSaveManager As WorkbookSaveManager
    Dim _workbookSaveManagerThread As Thread

    Public ReadOnly Property WorkbookSaveManager As WorkbookSaveManager
        Get
            Return _workbookSaveManager
        End Get
    End Property


    ''' <summary>
    ''' Setting this to True lets the waiting worker finish its loop, which triggers a tree rescan
    ''' within about 100 ms.
    ''' </summary>
    Public Property ConsoleTreeUpdate As Boolean
        Get
            Return _IsReadyForTreeUpdate
        End Get
        Set(value As Boolean)
            _IsReadyForTreeUpdate = value
        End Set
    End Property

#Region "Background Workers"

    ''' <summary>
    ''' Waits to be told if it is ready to scan for Treeview updates
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub BackgroundWorkerTreeUpdate_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' The worker completes only once the flag is True, checking again every 100 ms. Until then
        ' it never returns.
        Do Until _IsReadyForTreeUpdate
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' Launches the Treeview scan
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub BackgroundWorkerTreeUpdate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' The flag is cleared before TreeUpdate runs. A request made during the scan therefore
        ' survives and causes another pass. Restarting the worker keeps the wait-then-scan cycle
        ' going indefinitely.
        _IsReadyForTreeUpdate = False
        oConsole.TreeUpdate()
        _BackgroundWorkerTreeUpdate.RunWorkerAsync()
    End Sub

#End Region

    ''' <summary>
    ''' Passes a reference back to the Console object for SYTAREL use
    ''' </summary>
    ''' <param name="Console"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ConsolePass(ByVal Console As ConsoleDetail)
        ' Nearly every other member uses oConsole for the status form, the tree icons or the menu,
        ' so this must be called before Initialise or Logon.
        oConsole = Console
    End Sub

    ''' <summary>
    ''' Adds one child item for each product that the local client flags as SYTAREL-supported, and
    ''' labels each one with the reason it cannot be used, if any. It opens an ADODB connection only
    ''' for items that end up Ok. iConnection counts only the items added to the tree, so the slots
    ''' stay dense. Example: if A is unsupported, B is supported and allowed, and C is supported and
    ''' denied, then B gets index 0 and C gets index 1. Only slot 0 receives data and a connection.
    ''' </summary>
    Public Overrides Sub TreeNodePopulate(ByVal ConsoleTreeItem As ConsoleTreeItem)
        Dim TreeItem As TreeItemConnection
        Dim Ok As Boolean
        Dim RequiresAccess As Boolean
        Dim IsValid As Boolean
        Dim iConnection As Integer
        Dim Connections As csDtoProductList = Nothing
        Dim Allowed As Boolean

        Try
            ' A failure while listing is only logged as a warning, which leaves Connections as
            ' Nothing for the check below.
            Connections = oAgora.Direct.Fenteno.Product.ListGet(True, True, True, False)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

        ' With no product list the tree stays empty, but the status form is still closed.
        If Connections Is Nothing Then
            oConsole.StatusForm.Close()
            Exit Sub
        End If

        iConnection = 0

        For i As Integer = 0 To Connections.Item.Length - 1
            ' These are reset for each product so that one product's outcome cannot carry over
            ' into the next.
            IsValid = False
            RequiresAccess = False
            TreeItem = Nothing
            Allowed = False
            Ok = False
            oConsole.StatusForm.Message = oAgora.Translate("@INITIALISE_GEN", "@MENU_CONNECT") & " - " & Connections.Item(i).Code

            ' Products without the supported flag get no tree item and use no index.
            IsValid = oAgora.Direct.LocalClient.Alchemy.Product.Flags(csEngineConstants.LS_CONNECTION_FLAGS.IS_SYTAREL_SUPPORTED, Connections.Item(i).Code)

            If IsValid Then

                ' A product that Find locates is shown as access denied and is never opened,
                ' because Ok stays False.
                If oAgora.Direct.LocalClient.Alchemy.Product.Find(Connections.Item(i).Code) Then
                    TreeItem = New TreeItemConnection(Connections.Item(i).Description & " (" & oAgora.Translate("@ACCESS_DEN") & ")", Connections.Item(i).Code, iConnection)
                    ConsoleTreeItem.ChildAdd(TreeItem)
                Else


                    ' In demo mode, every supported product is shown and marked Ok, skipping the
                    ' engine and allocation checks entirely.
                    If oAgora.Direct.LocalClient.Alchemy.Product.IsDemoMode Then
                        'Show connection in demo mode
                        TreeItem = New TreeItemConnection(Connections.Item(i).Description & " (" & oAgora.Translate("@DEMO_MODE") & ")", Connections.Item(i).Code, iConnection)
                        ConsoleTreeItem.ChildAdd(TreeItem)
                        Ok = True
                    Else

                        ' Only MSSQL and Btrieve engines can reach the allocation check.
                        ' Sub-connections on those engines, and every other engine type, are
                        ' labelled and left unopened.
                        Select Case oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine
                            Case csEngineConstants.LS_CONNECTION.IS_MSSQL, csEngineConstants.LS_CONNECTION.IS_BTRIEVE
                                If Connections.Item(i).Connection.IsSubConnection Then
                                    ' Subconnection not supported
                                    TreeItem = New TreeItemConnection(Connections.Item(i).Description & " (" & oAgora.Translate("@ACCESS_DEN") & "; " & oAgora.Translate("@CONN_SUBNOSUP") & ")", Connections.Item(i).Code, iConnection)
                                    ConsoleTreeItem.ChildAdd(TreeItem)
                                Else
                                    RequiresAccess = True
                                End If

                            Case Else
                                Dim DatabaseConnection As String = ""
                                TreeItem = New TreeItemConnection(Connections.Item(i).Description & " (" & DatabaseConnection & oAgora.Translate("@DB_TYPNOTSUP"), Connections.Item(i).Code, iConnection)
                                ConsoleTreeItem.ChildAdd(TreeItem)
                        End Select

                        If RequiresAccess Then
                            ' Scans the allocation list of each module for the generic VBM
                            ' application. It compares the logon user code case-insensitively and
                            ' stops at the first match. A module whose list is Nothing is skipped.
                            For iModule As Integer = 0 To UBound(Connections.Item(i).Modules.Item)
                                Dim UsersTheGroups() As String = oAgora.Direct.Users.AllocationListGet(Connections.Item(i).Code, Connections.Item(i).Modules.Item(iModule).ModuleId, csEngineConstants.LS_APPLICATION.IS_GENERIC_VBM)

                                If Not UsersTheGroups Is Nothing Then
                                    For iUser As Integer = 0 To UBound(UsersTheGroups)
                                        If oAgora.Direct.Users.LogonUserCode.ToUpper = UsersTheGroups(iUser).ToUpper Then
                                            Allowed = True
                                            Exit For
                                        End If
                                    Next
                                End If

                                If Allowed Then Exit For
                            Next

                            ' An allowed user sees the plain description. Otherwise the label adds
                            ' both the access-denied and not-allocated reasons.
                            If Allowed Then
                                TreeItem = New TreeItemConnection(Connections.Item(i).Description, Connections.Item(i).Code, iConnection)
                                ConsoleTreeItem.ChildAdd(TreeItem)
                                Ok = True
                            Else
                                TreeItem = New TreeItemConnection(Connections.Item(i).Description & " (" & oAgora.Translate("@ACCESS_DEN") & "; " & oAgora.Translate("@USER_NOALLOC") & ")", Connections.Item(i).Code, iConnection)
                                ConsoleTreeItem.ChildAdd(TreeItem)
                            End If
                        End If

                    End If
                End If

                ' Every supported product that received an item takes the next index, whether or
                ' not it is Ok.
                If Not TreeItem Is Nothing Then
                    If Ok Then
                        ' The item is stored before the connection is opened. If the open fails,
                        ' the item stays in ConnectionData but is relabelled below, and its
                        ' ConnectionObject slot is never filled.
                        ConnectionData(iConnection) = TreeItem
                        Try
                            ' This text is handed to the connection-string builder, and debug mode
                            ' prefixes it. Example: product code ABC gives "[DEV] SYTAREL (ABC)".
                            Dim ConnectionText As String = "SYTAREL (" & TreeItem.FentenoProductCode & ")"
                            If oNeedle.Debug.DeveloperFile.IsDebugMode Then
                                ConnectionText = "[DEV] " & ConnectionText
                            End If
                            Dim TheConnectionString As String = oAgora.Fenteno.ConnectionStringDsnlessBuild(TreeItem.FentenoProductCode, ConnectionText)
                            Dim ThisConnection As New ADODB.Connection
                            Dim QueryTimeOut As Integer = oAgora.Direct.LocalClient.Engine.Connection.ListQueryTimeOut
                            ' A list timeout of zero leaves the ADODB default connection timeout
                            ' in place. CommandTimeout of 0 lets commands run without a time
                            ' limit.
                            If QueryTimeOut <> 0 Then
                                ThisConnection.ConnectionTimeout = QueryTimeOut
                            End If
                            ThisConnection.CommandTimeout = 0
                            ThisConnection.Open(TheConnectionString)
                            ConnectionObject(iConnection) = ThisConnection

                            ' While automating, an item whose product code matches any task's
                            ' ConnectionCode is expanded at once, without user action.
                            If IsAutomating Then
                                For iTask As Integer = 0 To _AutomationTaskList.TaskList.Count - 1
                                    If TreeItem.FentenoProductCode = _AutomationTaskList.TaskList(iTask).ConnectionCode Then
                                        TreeItem.Expand(True, Nothing)
                                        Exit For
                                    End If
                                Next
                            End If

                        Catch ex As Exception
                            ' Any failure while opening or expanding turns the item into an error
                            ' entry. It is marked expanded with no children and no commands, so
                            ' nothing on it can be acted on.
                            TreeItem.Text = Connections.Item(i).Description & " (" & oAgora.Translate("@CONN_ERR") & ")"
                            TreeItem.ChildClear()
                            TreeItem.IsExpanded = True
                            TreeItem.Commands.Clear()
                        End Try
                    Else
                        ' Items that are not Ok, such as denied or unsupported ones, are emptied
                        ' in the same way.
                        TreeItem.ChildClear()
                        TreeItem.IsExpanded = True
                        TreeItem.Commands.Clear()
                    End If

                    iConnection += 1
                End If
            End If

        Next

        oConsole.StatusForm.Close()

    End Sub

    ''' <summary>
    ''' Resets the temporary working folder, then creates the mutex and builds the icon table. The
    ''' icon table must exist before InitialiseTreeIcons, which looks icons up in it. Finally it
    ''' sets the library licence keys, before any compression or zip work.
    ''' </summary>
    Public Overrides Sub Initialise()

        'Delete the temporary SYTAREL directory if it exists and create a new one
        If Directory.Exists(Path.GetTempPath & "Renverex\SYTAREL\") Then
            ' A failed delete is ignored. CreateDirectory below then succeeds on the existing
            ' folder, and any leftover files remain.
            Try
                Directory.Delete(Path.GetTempPath & "Renverex\SYTAREL\", True)
            Catch
            End Try
        End If

        Directory.CreateDirectory(Path.GetTempPath & "Renverex\SYTAREL\")

        MutexSytarelApplication = New Threading.Mutex

        InitialiseHashTable()
        InitialiseMenu()
        InitialiseTreeIcons()

        Xceed.Compression.Licenser.LicenseKey = "XCEED-LICENSE-KEY-PLACEHOLDER"
        Xceed.FileSystem.Licenser.LicenseKey = "XCEED-LICENSE-KEY-PLACEHOLDER"
        Xceed.Zip.Licenser.LicenseKey = "XCEED-LICENSE-KEY-PLACEHOLDER"

    End Sub

    ''' <summary>
    ''' Replaces the About and Help entries under the Help menu with this application's own
    ''' commands. Each RemoveAt is followed by an Insert at the same index, so the item count and
    ''' the loop index stay valid and the menu order is kept.
    ''' </summary>
    Private Sub InitialiseMenu()

        oConsole.GenerateDefaultMenuStrip(ConnectionMenuStrip)

        For i As Integer = 0 To ConnectionMenuStrip.Items.Count - 1
            Dim thisitem As ToolStripItem = ConnectionMenuStrip.Items(i)

            Select Case thisitem.Name
                Case "ConsoleManagerParentBarHelp"
                    With CType(thisitem, ToolStripMenuItem)
                        For j As Integer = 0 To .DropDownItems.Count - 1
                            Select Case .DropDownItems(j).Name
                                Case "ConsoleManagerMenuItemAbout"
                                    .DropDownItems.RemoveAt(j)
                                    Dim NewAboutBarItem As New ConsoleMenuBarItem(New CommandAboutConsoleApplication(Me, False))
                                    .DropDownItems.Insert(j, NewAboutBarItem.Extender)

                                Case "ConsoleManagerMenuItemHelp"
                                    .DropDownItems.RemoveAt(j)
                                    Dim NewHelpBarItem As New ConsoleMenuBarItem(New CommandHelp(HelpText))
                                    .DropDownItems.Insert(j, NewHelpBarItem.Extender)

                            End Select
                        Next
                    End With
            End Select
        Next


    End Sub

    Public Overrides Sub ConsoleApplicationPass(ByVal ConsoleApplication As ConsoleApplication)
        ' Makes this instance reachable through SytarelMain. DirectCast throws if the console
        ' passes a different application type.
        SytarelMain.ConsoleApplication = DirectCast(ConsoleApplication, VbmApplication)
    End Sub

    ''' <summary>
    ''' Called when the console starts and the add-in may already be logged on. A success goes
    ''' straight on to the Agora logon, and any other result is returned unchanged. The Finally
    ''' block closes the status form whatever the outcome, including an exception.
    ''' </summary>
    Public Overrides Function IsLoggedOnWhenConsoleInitialises() As ConsoleApplicationLogonResult

        Try
            Dim LogonResult As ConsoleApplicationLogonResult = oExcel.IsLoggedOnAddinWhenConsoleInitialises()

            If LogonResult = ConsoleApplicationLogonResult.Succeeded Then
                Return LogOnPostExcelLogon()
            Else
                Return LogonResult
            End If

        Finally
            oConsole.StatusForm.Close()
        End Try

    End Function

    ''' <summary>
    ''' The two-second pause happens only when SaveAllWorkbooks returns True. Connections are closed
    ''' before the handler finishes and the session shuts down. Failure to remove the temporary
    ''' folder is ignored.
    ''' </summary>
    Public Overrides Sub Finish()

        If oExcel.SaveAllWorkbooks Then
            Thread.Sleep(2000) 'Wait a couple of seconds
        End If

        ConnectionCloseAll()
        oExcel.Finish()

        oAgora.System.SessionShutDown()

        Try
            Directory.Delete(Path.GetTempPath & "Renverex\SYTAREL\", True)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Shows the display name on the status form, logs on through oExcel, and attempts the Agora
    ''' logon only if that step succeeds. The status form is closed on every normal return.
    ''' </summary>
    Public Overrides Function Logon() As ConsoleApplicationLogonResult

        Dim Text As String = SytarelMain.ConsoleApplication.Data.ConsoleTreeDisplayName

        ' Doubling the ampersand makes it display as a literal character wherever a single & marks
        ' a mnemonic.
        If Text.Contains("Q&A") Then Text = Text.Replace("Q&A", "Q&&A")

        oConsole.StatusForm.Message = oAgora.Translate("@INITIALISE_GEN", Text)

        oConsole.StatusForm.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Budget Management", IconManager.IconStyle.Log_32x32)

        Dim iLogonResult As ConsoleApplicationLogonResult = oExcel.LogOn()

        If iLogonResult = ConsoleApplicationLogonResult.Succeeded Then
            iLogonResult = LogOnPostExcelLogon()
        End If

        oConsole.StatusForm.Close()

        Return iLogonResult

    End Function

    ''' <summary>
    ''' The Agora logon is the only step that follows a successful logon through oExcel.
    ''' </summary>
    Private Function LogOnPostExcelLogon() As ConsoleApplicationLogonResult

        Return LogOnToAgora()


    End Function

    Public Overrides ReadOnly Property IsLoggedOn() As Boolean
        Get
            Return _IsLoggedOn
        End Get
    End Property


    ''' <summary>
    ''' Initialises the Agora library and connects to Fenteno.
    ''' </summary>
    ''' <returns>True if successful</returns>
    ''' <remarks></remarks>
    Private Function LogOnToAgora() As ConsoleApplicationLogonResult
        ' Runs its steps in a fixed order: client start, session start, access test, user logon,
        ' serialisation check, and Fenteno start. Any failed step returns Failed at once, leaving
        ' _IsLoggedOn False. The credentials come from oExcel.XL, so the logon through oExcel must
        ' already have succeeded.
        Dim Alloc As Boolean

        If Not oAgora.System.ClientStart Then Return ConsoleApplicationLogonResult.Failed

        oConsole.StatusForm.Message = oAgora.Translate("@STARTING_UP")

        If Not oAgora.System.SessionStart(csEngineConstants.LS_APPLICATION.IS_GENERIC_VBM) Then Return ConsoleApplicationLogonResult.Failed

        Alloc = True

        'Test User Access
        Alloc = Not oAgora.Direct.LocalClient.Engine.User.Find(oExcel.XL.UserName, False)

        If Alloc Then
            Alloc = oAgora.Direct.LocalClient.Engine.User.ProfileGrantsAccessTo(csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_ACCESS)
        End If

        If Not Alloc Then
            SafeMessage(oAgora.Translate("@BGT_FORBIDDEN"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return ConsoleApplicationLogonResult.Failed
        End If

        oConsole.StatusForm.Message = oAgora.Translate("@LOGON")
        If Not oAgora.User.LogOn(oExcel.XL.UserName, oExcel.XL.Password) Then Return ConsoleApplicationLogonResult.Failed

        ' CheckSerialisation has already shown its own message. This line also stores the text so
        ' the console panel can show it through Message.
        If Not CheckSerialisation() Then
            MessageForConsolePanel = oAgora.Translate("@SERIAL_EXPIRED")
            Return ConsoleApplicationLogonResult.Failed
        End If

        oConsole.StatusForm.Message = oAgora.Translate("@STARTING_SRDCT")

        If Not oAgora.Fenteno.SystemStart Then Return ConsoleApplicationLogonResult.Failed

        ' The user name is copied from oExcel.XL, the same name used for the Agora logon just
        ' above.
        User = New VbmUser
        User.UserName = oExcel.XL.UserName

        ' The client setting LS_BUG/Logging switches on debug logging when it equals YES in any
        ' letter case. Any other value leaves logging as it was.
        If oAgora.Client.GetValue("LS_BUG", "Logging").ToUpper = "YES" Then
            oAgora.Direct.Debug.Logging = True
        End If
        oAgora.Debug.Log("Finishing logon")


        _IsLoggedOn = True

        Return ConsoleApplicationLogonResult.Succeeded


    End Function

    ''' <summary>
    ''' Selects the VISION list entry, then checks it. Demo mode counts as valid and sets IsDemoMode
    ''' without checking expiry. Otherwise the check fails only when ListModuleExpired reports
    ''' expiry, and in that case it shows a stop message first.
    ''' </summary>
    Private Function CheckSerialisation() As Boolean

        oAgora.Direct.LocalClient.Engine.Connection.ListFind("VISION", 0)

        If oAgora.Direct.LocalClient.Engine.Connection.ListDemoMode Then
            IsDemoMode = True
            Return True
        End If

        If oAgora.Direct.LocalClient.Engine.Connection.ListModuleExpired(9) Then
            SafeMessage(oAgora.Translate("@SERIAL_EXPIRED"), "", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Each value returned by TreeNodeIconAdd is kept in VbmTreeIconIndex for use by tree items.
    ''' Every name looked up here must exist as a key in IconHashTable, including the two
    ''' document-type keys added by InitialiseHashTableOther.
    ''' </summary>
    Private Sub InitialiseTreeIcons()

        ConsoleTreeItemIconIndex = New VbmTreeIconIndex
        ConsoleTreeItemIconIndex.ConnectionClosed = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Connection Closed"))
        ConsoleTreeItemIconIndex.ConnectionOpen = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Connection Open"))

        ConsoleTreeItemIconIndex.Budget = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Budget"))
        ConsoleTreeItemIconIndex.BudgetGroup = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Budget Group"))
        ConsoleTreeItemIconIndex.BudgetGroupAdjustment = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Budget Group Adjustment"))
        ConsoleTreeItemIconIndex.Workbook = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Workbook"))
        ConsoleTreeItemIconIndex.WorkbookComplete = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Workbook Complete"))

        ConsoleTreeItemIconIndex.ProcessingStatusNotReady = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Processing Not Ready"))

        ConsoleTreeItemIconIndex.ProcessingStatusReady = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Processing Ready"))
        ConsoleTreeItemIconIndex.ProcessingStatusValidated = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Processing Validated"))
        ConsoleTreeItemIconIndex.ProcessingStatusTransferred = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Processing Transferred"))
        ConsoleTreeItemIconIndex.ProcessingStatusFailed = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Processing Failed"))

        ConsoleTreeItemIconIndex.OtherFileIce = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "OtherDocumentTypeIce"))
        ConsoleTreeItemIconIndex.OtherFileDoc = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "OtherDocumentTypeDoc"))

    End Sub

    ''' <summary>
    ''' Runs the full Finish sequence (save, close connections, shut down the session, remove the
    ''' temporary folder) before clearing the flag, and always returns True.
    ''' </summary>
    Public Overrides Function Logoff() As Boolean
        Finish()

        _IsLoggedOn = False

        Return True
    End Function

    Public Property MessageForConsolePanel() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property

    Public Overrides Function Message() As String
        Return MessageForConsolePanel
    End Function

    ''' <summary>
    ''' Any exception from the About command is swallowed, so a failure simply shows nothing.
    ''' </summary>
    Public Overrides Sub ShowAbout()

        Try
            Dim cmdAbout As CommandAboutGvbm
            cmdAbout = New CommandAboutGvbm
            cmdAbout.Execute()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The same text is passed to CommandHelp when InitialiseMenu rebuilds the Help entry.
    ''' </summary>
    Public Overrides Function HelpText() As String
        Return "SYTAREL"
    End Function


    ''' <summary>
    ''' Set the various icon hashtables
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitialiseHashTable()

        ' The icons embedded in this assembly form the base table, and the system file-type icons
        ' are appended to it.
        IconHashTable = oNeedle.ResourceManager.IconHashTableGet(System.Reflection.Assembly.GetExecutingAssembly)
        InitialiseHashTableOther()

    End Sub

    Private Sub InitialiseHashTableOther()

        ' Adds the icons the system associates with the ice, doc and xls extensions, in small
        ' style, under the keys that InitialiseTreeIcons uses.
        oNeedle.ResourceManager.IconHashTableAppendFromIcon(IconHashTable, oNeedle.SystemIcons.GetIconAssociatedWithFileExtension("ice"), "OtherDocumentTypeIce", IconManager.IconStyle.Small)
        oNeedle.ResourceManager.IconHashTableAppendFromIcon(IconHashTable, oNeedle.SystemIcons.GetIconAssociatedWithFileExtension("doc"), "OtherDocumentTypeDoc", IconManager.IconStyle.Small)
        oNeedle.ResourceManager.IconHashTableAppendFromIcon(IconHashTable, oNeedle.SystemIcons.GetIconAssociatedWithFileExtension("xls"), "OtherDocumentTypeXls", IconManager.IconStyle.Small)

    End Sub


#Region "Automation Tasks"

    ''' <summary>
    ''' Each entry has the form "Key|Value" and is split on the bar. Unknown keys are ignored. A
    ''' missing bar or a non-numeric Version or Language throws, and AutomationTaskDetailPass
    ''' catches that. The decoded password has the user name's length cut from its front, so
    ''' UserName must come before Password in the list. Example: UserName "user1" and decoded
    ''' "user1pass1" give "pass1".
    ''' </summary>
    Private Function ConvertConsoleDetailForApplicationsToConsoleDetail(ConsoleDetail As AutomationTaskFileForApplications) As VbmAutomationTaskList
        Dim AutomationTaskList As New VbmAutomationTaskList
        Dim Task As VbmAutomationTask
        Dim OriginalProperty() As String

        AutomationTaskList.Application = ConsoleDetail.Application
        AutomationTaskList.ApplicationDetail = New VbmAutomationApplicationDetail
        AutomationTaskList.TaskList = New List(Of VbmAutomationTask)

        For i As Integer = 0 To ConsoleDetail.ApplicationDetail.Count - 1
            OriginalProperty = ConsoleDetail.ApplicationDetail(i).Split("|"c)
            Select Case OriginalProperty(0)
                Case "Version"
                    AutomationTaskList.ApplicationDetail.Version = CInt(OriginalProperty(1))

                Case "UserName"
                    AutomationTaskList.ApplicationDetail.UserName = OriginalProperty(1)
                Case "Password"
                    AutomationTaskList.ApplicationDetail.Password = oAgora.Direct.LocalClient.Engine.Library.PasswordDecode("PASSWORD_DECODE_KEY", OriginalProperty(1)).Substring(AutomationTaskList.ApplicationDetail.UserName.Length)

                Case "Language"
                    AutomationTaskList.ApplicationDetail.Language = CInt(OriginalProperty(1))

            End Select
        Next

        For iTaskList As Integer = 0 To ConsoleDetail.TaskList.Count - 1
            Task = New VbmAutomationTask
            ' Each inner list becomes one task. An ObjectType other than "0", "1" or "2" leaves
            ' the task's default value.
            For iSingleTask As Integer = 0 To ConsoleDetail.TaskList(iTaskList).Count - 1
                OriginalProperty = ConsoleDetail.TaskList(iTaskList)(iSingleTask).Split("|"c)

                Select Case OriginalProperty(0)
                    Case "ConnectionCode"
                        Task.ConnectionCode = OriginalProperty(1)
                    Case "TaskName"
                        Task.Name = OriginalProperty(1)
                    Case "ObjectGuid"
                        Task.ObjectGuid = OriginalProperty(1)
                    Case "ObjectType"
                        Select Case OriginalProperty(1)
                            Case "0"
                                Task.ObjectType = VbmBudgetObjectStyle.Budget
                            Case "1"
                                Task.ObjectType = VbmBudgetObjectStyle.Group
                            Case "2"
                                Task.ObjectType = VbmBudgetObjectStyle.Workbook
                        End Select
                End Select
            Next
            AutomationTaskList.TaskList.Add(Task)
        Next

        Return AutomationTaskList


    End Function

    ''' <summary>
    ''' Accepts only version 1. Any error is written to the result file with "Failed" as its first
    ''' line by the Finally block, while success writes nothing here. IsAutomating is set only after
    ''' the silent logon succeeds, which then makes TreeNodePopulate expand the matching
    ''' connections.
    ''' </summary>
    Public Overrides Function AutomationTaskDetailPass(ConsoleDetail As AutomationTaskFileForApplications) As Boolean
        Dim ErrorMessageList As New List(Of String)

        Try
            _AutomationTaskList = ConvertConsoleDetailForApplicationsToConsoleDetail(ConsoleDetail)
            'Check the version to see if we can read it
            If _AutomationTaskList.ApplicationDetail.Version <> 1 Then
                ErrorMessageList.Add("Unhandled ApplicationDetail Version of " & _AutomationTaskList.ApplicationDetail.Version.ToString)
                Return False
            End If

            If Not SilentLogOnExcel(_AutomationTaskList.ApplicationDetail.UserName, _AutomationTaskList.ApplicationDetail.Password, _AutomationTaskList.ApplicationDetail.Language) Then
                ErrorMessageList.Add(oAgora.Translate("@LOGON_XL_FAIL"))
                Return False
            End If

            'Turn off Popups
            IsAutomating = True

        Catch ex As Exception
            ErrorMessageList.Add("Can't read Task details")
            ErrorMessageList.Add(ex.Message)
            Return False
        Finally
            If ErrorMessageList.Count <> 0 Then
                ErrorMessageList.Insert(0, "Failed")
                oConsole.AutomationTaskWriteResultFile(ErrorMessageList)
            End If
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Keeps the existing session when the user name (ignoring case), password and language all
    ''' match. Otherwise it logs off and tries a silent logon. If that fails, it forces all add-ins
    ''' and retries once.
    ''' </summary>
    Private Function SilentLogOnExcel(UserName As String, Password As String, Language As Integer) As Boolean

        If Not oExcel.InitialiseExcel Then Return False

        If oExcel.XL.IsLoggedOn Then
            If oExcel.XL.UserName.ToUpper = UserName.ToUpper And oExcel.XL.Password = Password And oExcel.XL.Language = Language Then
                Return True
            End If
            oExcel.XL.LogOff()
        End If

        If Not oExcel.XL.LogOnSilent(UserName, Password, Language) Then
            oExcel.AddInForceAll()
            If Not oExcel.XL.LogOnSilent(UserName, Password, Language) Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs the tasks in list order, each against the connection found by its product code. A
    ''' missing connection or a failed task marks the run as failed, but the loop carries on with
    ''' the next task. Example: if task 0 succeeds and task 1's connection is missing, the file
    ''' reads "Failed", "Task 0 Succeeded", then task 0's lines, then "Task 1 Failed" and "Can't
    ''' find connection" followed by the code. The function returns True regardless, so the outcome
    ''' appears only in the file.
    ''' </summary>
    Public Overrides Function AutomationTaskProcess() As Boolean
        Dim ConnectionData As TreeItemConnection
        Dim MessageList As New List(Of String)
        Dim TaskFailed As Boolean

        TaskFailed = False

        Try
            Dim XmlResult As List(Of String)

            For iTask As Integer = 0 To _AutomationTaskList.TaskList.Count - 1

                ConnectionData = FindConnectionDataByFentenoProductCode(_AutomationTaskList.TaskList(iTask).ConnectionCode)

                If ConnectionData Is Nothing Then
                    MessageList.Add("Task " & iTask.ToString & " Failed")
                    MessageList.Add("Can't find connection " & _AutomationTaskList.TaskList(iTask).ConnectionCode)
                    TaskFailed = True
                Else
                    XmlResult = New List(Of String)
                    If ConnectionData.AutomationTaskProcess(_AutomationTaskList.TaskList(iTask), XmlResult) Then
                        XmlResult.Insert(0, "Task " & iTask.ToString & " Succeeded")
                    Else
                        XmlResult.Insert(0, "Task " & iTask.ToString & " Failed")
                        TaskFailed = True
                    End If
                    MessageList.AddRange(XmlResult)
                End If

            Next

        Catch ex As Exception
            MessageList.Add("Unhandled error during automation")
            MessageList.Add(ex.Message)
            TaskFailed = True
        Finally
            If TaskFailed Then
                MessageList.Insert(0, "Failed")
            Else
                MessageList.Insert(0, "Succeeded")
            End If
            oConsole.AutomationTaskWriteResultFile(MessageList)
        End Try

        Return True

    End Function


#End Region


End Class
