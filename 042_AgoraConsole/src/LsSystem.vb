Imports System.Environment
Imports System.Reflection
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.IconManager
Imports Agora.Engine.csEngineConstants
Imports Agora.Agora.Gateway.csGatewayConstants
Imports System.Xml

Friend Module LsSystem
    '======================================================================
    'This variable enables this application's main classes to be named
    'differently from the assembly name as we do not have namespaceing in vb.net
    'for classes in modules only
    '======================================================================
    Friend WithEvents oConsole As New ConsoleDetail
    Friend DefaultConsolePanel As ucPanelLabel
    Friend DefaultConsoleMenuParentBars As New ArrayList
    Private _DefaultMenuStrip As MenuStrip
    Private _DefaultToolStrip As ToolStrip
    Private _DefaultContextMenuStrip As ContextMenuStrip
    Private _DefaultStatusStrip As StatusStrip
    Friend frm As frmExplorer
    Friend AssemblyName As String = System.Reflection.AssemblyName.GetAssemblyName(System.Reflection.Assembly.GetExecutingAssembly.Location).Name
    Friend oNeedle As New Needle.Main
    Friend oAgora As AgoraFacade = oNeedle.Agora
    Friend ProjectDisplayName As String
    'A window which visually indicates a process is busy
    Friend StatusFormPanel As ucPanelLabel = New ucPanelLabel("")
    ''' <summary>
    ''' Rebuilt on every Initialise. The Application entries follow console application index order.
    ''' </summary>
    Friend TreeIconIndex As TreeNodeIconIndex
    Friend Const ProjectClientGroup As String = "VisionConsole"
    'Determines whether icons are present
    Friend IconHashTable As Hashtable
    'Used to hold the filename for an automation task if used
    Public AutomationTaskFilePath As String = ""
    Private _Language As LS_LANGUAGE    'Language when last set
    Private _ConsoleApplicationDetailsInitial As List(Of ConsoleApplicationDetail)    'Configuration of the setup file when the system is initialised from a file
    'Holds the path to the setup filepath if supplied as a command line parameter, 
    'this will override any setup file stored in registery settings when the console is launched
    Friend SetupFilePath As String
    'Holds details of the applications running on the console for the current setup file
    Friend ConsoleApplicationDetailsCurrent As List(Of ConsoleApplicationDetail)

    ''' <summary>
    ''' Setup parsing must precede Initialise, which builds icons and tree items from the loaded
    ''' applications. With an automation task, the main form is never shown.
    ''' </summary>
    <STAThread()> Public Sub Main()
        'Get icon libary before loading console applications due to a bug in the icon manager
        IconHashTable = oNeedle.ResourceManager.IconHashTableGet(Assembly.GetExecutingAssembly())
        oAgora.System.ClientStart()

        ProjectDisplayName = oAgora.Translate("@VISION_CONSOLE")
        DefaultConsolePanel = New ucPanelLabel(oAgora.Translate("@TREE_SELCTNODE"))
        ' The language is captured here so the first display update does not trigger a full
        ' LanguageChange.
        _Language = oAgora.Direct.LocalClient.Engine.Language.Translation
        frm = New frmExplorer
        InitialiseFromSetupFile()
        Initialise()
        'Synchronise the objects with the form and display the remaining elements of the user interface 
        'using the standard library
        frm.Synchronise()
        'Set the default selection to the root node if it exists
        frm.tvTree.SelectedNode = frm.tvTree.Nodes(0)
        frm.tvTree.Focus()
        If AutomationTaskFilePath <> "" Then
            Dim ConsoleApplication As ConsoleApplication = Nothing
            Try
                ' If this lookup throws, ConsoleApplication stays Nothing. The Finish call in
                ' Finally is wrapped in its own Try for that reason.
                ConsoleApplication = oConsole.ConsoleApplicationGet(AutomationHandler.ConsoleApplicationIndex)
                ' A False result is reported as the application not supporting task processing.
                If Not (ConsoleApplication.AutomationTaskProcess) Then
                    Dim Details As List(Of String) = New List(Of String)
                    Details.Add("Failed")
                    Details.Add("Console application does not implement task processing")
                    AutomationHandler.AutomationTaskWriteErrorFile(Details)
                End If
            Catch ex As Exception
                Dim Details As List(Of String) = New List(Of String)
                Details.Add("Failed")
                Details.Add("Unhandled error during automation")
                Details.Add(ex.Message)
                If Not ex.InnerException Is Nothing Then
                    Details.Add(ex.InnerException.Message)
                End If
                AutomationHandler.AutomationTaskWriteErrorFile(Details)
            Finally
                ' Finish is attempted on every automation outcome, and its errors are ignored. End
                ' then stops the process before frm.ShowDialog is reached.
                Try
                    ConsoleApplication.Finish()
                Catch
                End Try
                End
                'End the entire console manager application using the end statement   so that the main form does not show
            End Try
        End If

        frm.ShowDialog()
    End Sub
    Private Sub InitialiseFromSetupFile()
        'Check whether any files have been passed as a parameters at the command line which could potentially launch the console
        Dim CommandLineItems() As String = GetCommandLineArgs()
        ' Element 0 is the program path, so more than one element means real arguments were given.
        If CommandLineItems.Length > 1 Then
            For i As Integer = 0 To CommandLineItems.Length - 1
                ' Only the first .VCSF argument and the first .VCAS argument are taken. The
                ' extension test ignores case, and environment variables in the path are expanded.
                If SetupFilePath = "" Then
                    If System.IO.Path.GetExtension(CommandLineItems(i)).ToUpper = ".VCSF" Then
                        SetupFilePath = ExpandEnvironmentVariables(CommandLineItems(i))
                    End If
                End If
                If AutomationTaskFilePath = "" Then
                    If System.IO.Path.GetExtension(CommandLineItems(i)).ToUpper = ".VCAS" Then
                        AutomationTaskFilePath = ExpandEnvironmentVariables(CommandLineItems(i))
                    End If
                End If
            Next
        End If
        If SetupFilePath <> "" Then
            _ConsoleApplicationDetailsInitial = SetupFileParse(SetupFilePath)
            ' SetupFileParse has already shown the error, so the process just ends.
            If _ConsoleApplicationDetailsInitial Is Nothing Then
                End
            End If
            InitialiseFromSetupFileHelper(_ConsoleApplicationDetailsInitial)
        Else
            ' Empty lists let IsSetupFileChanged compare counts when no setup file was given.
            _ConsoleApplicationDetailsInitial = New List(Of ConsoleApplicationDetail)
            ConsoleApplicationDetailsCurrent = New List(Of ConsoleApplicationDetail)
        End If
        If AutomationTaskFilePath <> "" Then
            ' Automation is prepared after the setup file is loaded. If preparation fails, the
            ' process ends.
            If Not (AutomationHandler.InitialiseForAutomation()) Then
                End
            End If
        End If
    End Sub
    ''' <summary>
    ''' At startup both the current and the initial fields end up holding this same list instance.
    ''' They only diverge when one of them is reassigned.
    ''' </summary>
    Private Sub InitialiseFromSetupFileHelper(ByVal newConsoleApplications As List(Of ConsoleApplicationDetail))

        ConsoleApplicationDetailsCurrent = newConsoleApplications
        LoadConsoleApplication(newConsoleApplications)
    End Sub
    ''' <summary>
    ''' The file is parsed twice, so the initial list is a separate instance from the one loaded
    ''' into the console. SetupFilePath and the initial list change only when opening succeeds. If
    ''' parsing fails, False is returned and the running applications are left as they are.
    ''' </summary>
    Public Function SetupFileOpen(ByVal filename As String) As Boolean
        Dim newConsoleApplications As List(Of ConsoleApplicationDetail) = SetupFileParse(filename)
        If newConsoleApplications Is Nothing OrElse Not (SetupFileOpen(newConsoleApplications)) Then
            Return False
        Else
            _ConsoleApplicationDetailsInitial = SetupFileParse(filename)
            SetupFilePath = filename
            Return True
        End If
    End Function
    Public Function SetupFileOpen(ByVal newConsoleApplications As List(Of ConsoleApplicationDetail)) As Boolean
        Try
            If Not (FinishConsoleApplications()) Then
                Return False
            End If
            ' Clearing must come before loading, because LoadConsoleApplication reads applications
            ' back by loop index starting at 0.
            oConsole.Clear()
            Try
                InitialiseFromSetupFileHelper(newConsoleApplications)
            Catch
                _ConsoleApplicationDetailsInitial = New List(Of ConsoleApplicationDetail)
                ConsoleApplicationDetailsCurrent = New List(Of ConsoleApplicationDetail)
            End Try
            Initialise()
            frm.Synchronise()
            'Set the default selection to the root node if it exists
            frm.tvTree.SelectedNode = frm.tvTree.Nodes(0)
            frm.tvTree.Focus()
            Return True
        Catch ex As Exception
            'Throw really defeats our attempt to print out the error because .Net bombs out
            oAgora.Debug.Warning(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing after showing an error box on any failure: the start treats Nothing as
    ''' fatal, SetupFileOpen returns False. Only ConsoleApplicationDetail elements produce entries,
    ''' kept in file order. The reader is closed on every path.
    ''' </summary>
    Private Function SetupFileParse(ByVal fileName As String) As List(Of ConsoleApplicationDetail)
        Dim consoleApplicationDetailCurrent As New List(Of ConsoleApplicationDetail)
        Dim setupReader As XmlTextReader = Nothing
        Try
            setupReader = New XmlTextReader(fileName)
            ' With no resolver, no external DTDs or entities are fetched while reading.
            setupReader.XmlResolver = Nothing
            While setupReader.Read()
                Select Case setupReader.NodeType
                    Case XmlNodeType.Element
                        Select Case setupReader.Name
                            Case "ConsoleApplications"
                            Case "ConsoleApplicationDetail"
                                Dim consoleApplication As New ConsoleApplicationDetail
                                consoleApplication.Restore(setupReader, 0)
                                consoleApplicationDetailCurrent.Add(consoleApplication)
                        End Select
                End Select
            End While
            setupReader.Close()
        Catch ex As Exception
            Dim updatedMessage As New System.Text.StringBuilder
            updatedMessage.Append("Invalid File")
            updatedMessage.Append(ControlChars.NewLine)
            updatedMessage.Append(fileName)
            updatedMessage.Append(ControlChars.NewLine)
            updatedMessage.Append(ex.Message)
            If Not (ex.InnerException Is Nothing) Then
                updatedMessage.Append(ControlChars.NewLine)
                updatedMessage.Append(ex.InnerException.Message)
            End If
            MessageBox.Show(updatedMessage.ToString, AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Finally
            If setupReader IsNot Nothing Then
                setupReader.Close()
            End If
        End Try
        Return consoleApplicationDetailCurrent
    End Function
    ''' <summary>
    ''' Nothing, an assembly without the VisionConsoleSetupFileDetail type, or any creation error
    ''' ends the process.
    ''' </summary>
    Private Sub LoadConsoleApplication(ByVal newConsoleApplications As List(Of ConsoleApplicationDetail))
        If newConsoleApplications Is Nothing Then
            End
        End If
        Try
            Dim setupFileHandler As New VisionConsoleSetupFileHandler
            For i As Integer = 0 To newConsoleApplications.Count - 1
                If setupFileHandler.ExtractVisionConsoleSetupFileDetailFromDll(newConsoleApplications(i).AssemblyFile) Is Nothing Then
                    Dim message As New System.Text.StringBuilder
                    message.AppendLine("The console application '" & newConsoleApplications(i).ConsoleTreeDisplayName & "' at")
                    message.AppendLine("'" & newConsoleApplications(i).AssemblyFile & "'")
                    message.AppendLine("is not a valid console application as it does not contain a Type (class) named 'VisionConsoleSetupFileDetail'")
                    message.AppendLine("which implements Agora.Console.IVisionConsoleApplicationDetail in Agora.Console.Library.dll.")
                    message.AppendLine("Only valid console applications are allowed so that end users can manage their own setup files using the ")
                    message.AppendLine("Console Applications Manager (File | Manage Console Applications...).")
                    oAgora.Debug.Warning(message.ToString)
                    End
                End If
                'Create ConsoleApplications
                oConsole.ConsoleApplicationAdd(CType(Activator.CreateInstanceFrom(newConsoleApplications(i).AssemblyFile, newConsoleApplications(i).TypeName).Unwrap, ConsoleApplication))
                ' LoadConsoleApplication requires the console to be empty before the loop, because
                ' the application added on pass i is read back with ConsoleApplicationGet(i).
                ' Setup file order therefore fixes each application's index, and that index is
                ' shared by its tree item, its select command, its tree icon and the automation
                ' index.
                oConsole.ConsoleApplicationGet(i).Data = newConsoleApplications(i)
                oConsole.ConsoleApplicationGet(i).ConsoleApplicationPass(oConsole.ConsoleApplicationGet(i))
            Next
        Catch ex As Exception
            Dim message As New System.Text.StringBuilder
            message.AppendLine("Invalid setup file")
            message.Append(ex.Message)
            If Not (ex.InnerException Is Nothing) Then
                message.Append(ControlChars.NewLine)
                message.Append(ex.InnerException.Message)
            End If
            MessageBox.Show(message.ToString, AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try
    End Sub

    Private Sub InitialiseConsoleApplication()
        Dim Command As CommandConsoleApplicationSelect
        Dim ApplicationTreeItem As ApplicationTreeItem
        Dim RootTreeItem As ConsoleTreeItem = oConsole.TreeNodeGet(0)
        Dim ConsoleApplication As ConsoleApplication
        For i As Integer = 0 To oConsole.ConsoleApplicationCount - 1
            ConsoleApplication = oConsole.ConsoleApplicationGet(i)
            'Allow the console manager to pass a gateway client reference for data exchange purposes
            'Development Note: ConsoleApplicationPass do not check if the objects return is 
            'Nothing because if it is then there is a coding bug in the console
            ConsoleApplication.ConsolePass(oConsole)
            'Create a tree item and add it to the display tree
            ApplicationTreeItem = New ApplicationTreeItem(ConsoleApplication.Data.ConsoleTreeDisplayName, ConsoleApplication, i)
            RootTreeItem.ChildAdd(ApplicationTreeItem)

            'Add a command
            Command = New CommandConsoleApplicationSelect(ConsoleApplication.Data.ConsoleTreeDisplayName, i, ConsoleApplication.Data.ConsoleTreeIconFile)
            RootTreeItem.Commands.Add(Command)

            If AutomationTaskFilePath <> "" AndAlso i = AutomationHandler.ConsoleApplicationIndex Then
                ' Only the application chosen for automation receives the task details. If it
                ' rejects them, it is finished and the process ends.
                If Not (ConsoleApplication.AutomationTaskDetailPass(AutomationHandler.ConsoleDetailForApplication)) Then
                    ConsoleApplication.Finish()
                    End
                End If
            End If
            Select Case ConsoleApplication.IsLoggedOnWhenConsoleInitialises
                Case ConsoleApplicationLogonResult.Succeeded
                    InitialiseConsoleApplicationPostLogon(ConsoleApplication, ApplicationTreeItem)
                    ' The logon command is added first to this item's Commands, and the logoff
                    ' handler reads it back as Commands(0).
                    ApplicationTreeItem.Commands.Add(New CommandLogOnLogOff(True, ApplicationTreeItem))
                Case ConsoleApplicationLogonResult.Failed
                    ' A "..." placeholder child keeps a logged-off application expandable without
                    ' initialising it.
                    ApplicationTreeItem.ChildAdd(New ApplicationTreeItem("...", ConsoleApplication, i))
                    ApplicationTreeItem.IsExpanded = False
                    ApplicationTreeItem.Commands.Add(New CommandLogOnLogOff(False, ApplicationTreeItem))
                Case ConsoleApplicationLogonResult.Unavailable
                    ApplicationTreeItem.IsUnavailable = True
                    ApplicationTreeItem.Message = ConsoleApplication.Message
                    ' An unavailable application with no message of its own shows the translated
                    ' default.
                    If ApplicationTreeItem.Message = "" Then
                        ApplicationTreeItem.Message = oAgora.Translate("@CONSOLE_AVLNO")
                    End If
            End Select
        Next

    End Sub
    Public Sub InitialiseConsoleApplicationPostLogon(ByVal ConsoleApplication As ConsoleApplication, ByVal TreeItem As ConsoleTreeItem)
        Dim ConsoleApplicationTranslated As String
        ConsoleApplication.ConsoleTreeItem = TreeItem
        ConsoleApplicationTranslated = ConsoleApplication.Data.ConsoleTreeDisplayName
        ' Doubling the ampersand is the Windows Forms escape for a literal "&". Only the exact
        ' text "Q&A" is escaped.
        If ConsoleApplicationTranslated.Contains("Q&A") Then
            ConsoleApplicationTranslated = ConsoleApplicationTranslated.Replace("Q&A", "Q&&A")
        End If
        oConsole.StatusForm.Message = oAgora.Translate("@INITIALISE_GEN", ConsoleApplicationTranslated)
        'Set the icon
        oConsole.StatusForm.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "console", IconManager.IconStyle.Large)
        ConsoleApplication.Initialise()
        oConsole.StatusForm.Message = oAgora.Translate("@DISPLAY_UPDATE")
        ConsoleApplication.TreeNodePopulate(TreeItem)
        ' TreeItem must really be an ApplicationTreeItem, or this cast throws.
        CType(TreeItem, ApplicationTreeItem).IsInitialisedApplication = True
        oConsole.StatusForm.Close()
    End Sub
    Private Sub Initialise()

        'Set the default icon
        oConsole.StatusForm.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "console", IconManager.IconStyle.Large)
        'The following must be done here as it after the tree idle method has altered it
        frm.tvTree.AllowDrop = True
        frm.tvTree.ContextMenu = Nothing
        'Setting the label is done before menus so that the icon is successfully set
        frm.Text = oAgora.Translate("@VISION_CONSOLE")
        frm.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "console.ico", IconManager.IconStyle.Large)
        ' This must follow LoadConsoleApplication, because it reads each loaded application's icon
        ' file. It must precede InitialiseConsoleApplication, which needs the root node it adds.
        InitialiseTreeNode()
        'Menu items need to be completed before the console applications are initialised
        GenerateDefaultMenuStrip(_DefaultMenuStrip)
        GenerateDefaultToolStrip(_DefaultToolStrip)
        GenerateDefaultContextMenuStrip(_DefaultContextMenuStrip)
        oConsole__GenerateDefaultStatusStrip(_DefaultStatusStrip)
        InitialiseConsoleApplication()
    End Sub
    ''' <summary>
    ''' Every tree item reached here must implement ILanguageChangable, or the CType throws. Only
    ''' the root and its immediate children are visited by these loops.
    ''' </summary>
    Private Sub LanguageChange()
        ProjectDisplayName = oAgora.Translate("@VISION_CONSOLE")
        DefaultConsolePanel = New ucPanelLabel(oAgora.Translate("@TREE_SELCTNODE"))
        GenerateDefaultMenuStrip(_DefaultMenuStrip)
        GenerateDefaultToolStrip(_DefaultToolStrip)
        GenerateDefaultContextMenuStrip(_DefaultContextMenuStrip)

        'Recursive node tree list translation is done from the root node and not the form because
        'node labels are static
        Dim root As TreeNodeExtender = frm.tvTree.Nodes(0)
        CType(root.ConsoleTreeItemGet, ILanguageChangable).LanguageChange()
        With root.ConsoleTreeItemGet
            For j As Integer = 0 To .Commands.Count - 1
                .Commands.Item(j).LanguageChange()
            Next
            .UpdateConsole()
        End With
        For i As Integer = 0 To root.Nodes.Count - 1
            CType(CType(root.Nodes(i), TreeNodeExtender).ConsoleTreeItemGet, ILanguageChangable).LanguageChange()
            With CType(root.Nodes(i), TreeNodeExtender).ConsoleTreeItemGet
                For j As Integer = 0 To .Commands.Count - 1
                    .Commands.Item(j).LanguageChange()
                Next
                .UpdateConsole()
            End With
        Next
        frm.Text = oAgora.Translate("@VISION_CONSOLE")
    End Sub
    Private Sub oConsole__AutomationTaskWriteErrorFile(ByVal Details As List(Of String)) Handles oConsole._AutomationTaskWriteErrorFile
        AutomationHandler.AutomationTaskWriteErrorFile(Details)
    End Sub
    ''' <summary>
    ''' Each call builds a new MenuStrip and assigns it through ms. The same routine serves both the
    ''' private default and requests raised by oConsole.
    ''' </summary>
    Private Sub GenerateDefaultMenuStrip(ByRef ms As MenuStrip) Handles oConsole._GenerateDefaultMenuStrip
        Dim MenuItem As ConsoleMenuBarItem
        'Create the menu and its parent bars
        ms = New MenuStrip
        Dim ParentMenuBar As ToolStripMenuItem
        ParentMenuBar = New ToolStripMenuItem()
        With ParentMenuBar
            .Name = "ConsoleManagerParentBarFile"
            .Text = oAgora.Translate("@FILE&")
        End With
        ms.Items.Add(ParentMenuBar)
        MenuItem = New ConsoleMenuBarItem(New CommandConsoleApplicationsNew)
        MenuItem.Extender.Name = "ConsoleManagerMenuItemConsoleApplicationsNew"
        ParentMenuBar.DropDownItems.Add(MenuItem.Extender)
        MenuItem = New ConsoleMenuBarItem(New CommandConsoleApplicationsOpen)
        MenuItem.Extender.Name = "ConsoleManagerMenuItemConsoleApplicationsOpen"
        ParentMenuBar.DropDownItems.Add(MenuItem.Extender)
        MenuItem = New ConsoleMenuBarItem(New CommandConsoleApplicationsSave)
        MenuItem.Extender.Name = "ConsoleManagerMenuItemConsoleApplicationsSave"
        ParentMenuBar.DropDownItems.Add(MenuItem.Extender)
        MenuItem = New ConsoleMenuBarItem(New CommandConsoleApplicationsSaveAs)
        MenuItem.Extender.Name = "ConsoleManagerMenuItemConsoleApplicationsSaveAs"
        ParentMenuBar.DropDownItems.Add(MenuItem.Extender)
        ParentMenuBar.DropDownItems.Add(New ToolStripSeparator())
        MenuItem = New ConsoleMenuBarItem(New CommandConsoleApplicationsManage)
        MenuItem.Extender.Name = "ConsoleManagerMenuItemConsoleApplicationsManage"
        ParentMenuBar.DropDownItems.Add(MenuItem.Extender)
        ParentMenuBar.DropDownItems.Add(New ToolStripSeparator())
        MenuItem = New ConsoleMenuBarItem(New CommandQuit)
        MenuItem.Extender.Name = "ConsoleManagerMenuItemQuit"
        ParentMenuBar.DropDownItems.Add(MenuItem.Extender)

        ParentMenuBar = New ToolStripMenuItem()
        With ParentMenuBar
            .Name = "ConsoleManagerParentBarHelp"
            .Text = oAgora.Translate("@HELP&")
        End With
        ms.Items.Add(ParentMenuBar)
        MenuItem = New ConsoleMenuBarItem(New CommandHelp("Vision"))
        MenuItem.Extender.Name = "ConsoleManagerMenuItemHelp"
        ParentMenuBar.DropDownItems.Add(MenuItem.Extender)
        ParentMenuBar.DropDownItems.Add(New ToolStripSeparator())
        MenuItem = New ConsoleMenuBarItem(New CommandAboutConsole)
        MenuItem.Extender.Name = "ConsoleManagerMenuItemAbout"
        ParentMenuBar.DropDownItems.Add(MenuItem.Extender)
    End Sub
    Private Sub GenerateDefaultToolStrip(ByRef ts As ToolStrip) Handles oConsole._GenerateDefaultToolStrip
        Dim ToolButtonItem As ConsoleToolBarButton
        ts = New ToolStrip
        'Set the grip style to invisible
        ts.GripStyle = ToolStripGripStyle.Hidden
        ToolButtonItem = New ConsoleToolBarButton(New CommandAboutConsole)
        ToolButtonItem.Extender.Name = "ConsoleManagerToolBarItemAbout"
        ToolButtonItem.Extender.DisplayStyle = ToolStripItemDisplayStyle.Image
        ts.Items.Add(ToolButtonItem.Extender)
    End Sub
    Private Sub GenerateDefaultContextMenuStrip(ByRef cms As ContextMenuStrip) Handles oConsole._GenerateDefaultContextMenuStrip
        Dim MenuItem As ConsoleMenuBarItem
        cms = New ContextMenuStrip
        MenuItem = New ConsoleMenuBarItem(New CommandAboutConsole)
        MenuItem.Extender.Name = "ConsoleManagerToolBarItemAbout"
        cms.Items.Add(MenuItem.Extender)
    End Sub
    ''' <summary>
    ''' If the right panel has no controls, the exception is swallowed and o keeps the caller's
    ''' value.
    ''' </summary>
    Private Sub oConsole__PanelTagGet(ByRef o As Object) Handles oConsole._PanelTagGet
        Try
            o = frm.splcMain.Panel2.Controls(0).Tag
        Catch
        End Try
    End Sub
    Private Sub oConsole_DisplayObjectUpdate(ByVal ms As MenuStrip, ByVal ts As ToolStrip, ByVal Panel As UserControl, ByVal ss As StatusStrip) Handles oConsole._DisplayObjectUpdate
        Try
            frm.SuspendLayout()
            ' The language is checked on every display update, because this is the only place a
            ' change is detected. It runs before the defaults are picked below, so they are
            ' rebuilt in the new language first.
            If _Language <> oAgora.Direct.LocalClient.Engine.Language.Translation Then
                _Language = oAgora.Direct.LocalClient.Engine.Language.Translation
                LanguageChange()
            End If
            'Create a new parent bar if is changed in the new settings (e.g. to handle the fact an console may need to temporarily
            'remove a main menu item or submenu, perhaps for security rights reasons)
            'Bar does not exist or the new details are a parent bar we havn't seen before 
            'typically because one of the options in the console setup was removed.
            Dim NewToolBar As ToolStrip = If(ts Is Nothing, _DefaultToolStrip, ts)
            NewToolBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            frm.Controls.Remove(frm.tsMain)
            frm.tsMain = NewToolBar
            frm.Controls.Add(frm.tsMain)
            Dim NewMenu As MenuStrip = If(ms Is Nothing, _DefaultMenuStrip, ms)
            frm.Controls.Remove(frm.msMain)
            frm.msMain = NewMenu
            frm.Controls.Add(frm.msMain)

            If Panel IsNot Nothing Then
                'Consoles should avoid using setselecteditem
                'Attempts to avoid the double handling problem with the id selector
                'The tree node which is set when selected changes the screen element
                Try
                    oNeedle.WindowManager.WindowLock(frm.splcMain.Panel2)
                    Dim PanelControls As Control.ControlCollection = frm.splcMain.Panel2.Controls
                    ' The panel is replaced only when it is not already shown, so selecting the
                    ' same panel again does not clear and re-add it.
                    If Not PanelControls.Contains(Panel) Then
                        PanelControls.Clear()
                        'Panel can exists independantly or in the custom panel for this form
                        PanelControls.Add(Panel)
                        Panel.Dock = DockStyle.Fill
                    End If
                Finally
                    oNeedle.WindowManager.WindowUnlock(frm.splcMain.Panel2)
                End Try
            End If
            Dim NewStatusStrip As StatusStrip = If(ss Is Nothing, _DefaultStatusStrip, ss)
            frm.Controls.Remove(frm.ssMain)
            frm.ssMain = NewStatusStrip
            frm.Controls.Add(frm.ssMain)
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
        ' Layout is resumed outside the Try, so it resumes even when an update step failed.
        frm.ResumeLayout(True)
    End Sub
    ''' <summary>
    ''' Either step can cancel the exit. End runs only when both succeed.
    ''' </summary>
    Public Sub Finish()
        If Not (FinishConsoleApplications()) Then
            Exit Sub
        End If
        If Not (FinishSetupFile()) Then
            Exit Sub
        End If
        End
    End Sub
    ''' <summary>
    ''' All vetoes are collected before any application is finished, so if one application refuses,
    ''' none of them has been finished. Any exception counts as a refusal.
    ''' </summary>
    Public Function FinishConsoleApplications() As Boolean
        Try
            For i As Integer = 0 To oConsole.ConsoleApplicationCount - 1
                If Not (oConsole.ConsoleApplicationGet(i).IsFinishAllowed) Then
                    Return False
                End If
            Next
            For i As Integer = 0 To oConsole.ConsoleApplicationCount - 1
                oConsole.ConsoleApplicationGet(i).Finish()
            Next
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Entries are compared by count and then by NameInternal at the same position, so a reorder
    ''' counts as a change. For example, initial [A, B] against current [B, A] returns True. Changes
    ''' to other fields of an entry are not detected. Both lists must be non-Nothing.
    ''' </summary>
    Private Function IsSetupFileChanged() As Boolean
        Dim IsNewSetupFileRequired As Boolean = False
        'First check is that there are different number of console applications running which
        'would definitely indiate tha there is a change in the setup file since we started
        IsNewSetupFileRequired = ConsoleApplicationDetailsCurrent.Count <> _ConsoleApplicationDetailsInitial.Count
        If Not (IsNewSetupFileRequired) Then
            'Do a detailed check for changes in the setup file, going through the deets
            For i As Integer = 0 To ConsoleApplicationDetailsCurrent.Count - 1
                Dim CurrentConsoleApplicationDetail As ConsoleApplicationDetail = ConsoleApplicationDetailsCurrent(i)
                If CurrentConsoleApplicationDetail.NameInternal <> _ConsoleApplicationDetailsInitial(i).NameInternal Then
                    IsNewSetupFileRequired = True
                    Exit For
                End If
            Next
        End If
        Return IsNewSetupFileRequired
    End Function
    Public Function FinishSetupFile() As Boolean
        'Check is that there are different number of console applications running which
        'would definitely indiate tha there is a change in the setup file since we started
        If Not (IsSetupFileChanged()) Then
            Return True
        End If
        ' A failed or cancelled save asks again. No exits without saving, and Cancel aborts the
        ' exit.
        While True
            'Ask the user whether the changes should be saved
            Select Case SafeMessage(oAgora.Translate("@SAVE_CHANGES?", "@VISION_CONSOLE"), , MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                Case Windows.Forms.DialogResult.Yes
                    Dim SetupFile As CommandConsoleApplicationsSave = New CommandConsoleApplicationsSave
                    'Create a new setup file reflecting the console applications running 
                    If SetupFile.Execute Then
                        Return True
                    End If
                Case Windows.Forms.DialogResult.No
                    Return True
                Case Windows.Forms.DialogResult.Cancel
                    Return False
            End Select
        End While
    End Function
    Public Function SafeMessage(ByVal Text As String, Optional ByVal Caption As String = "", Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Icon As MessageBoxIcon = MessageBoxIcon.Error) As DialogResult
        ' An empty caption falls back to the project display name.
        If Caption = "" Then
            'Use the latest active form's label
            Caption = ProjectDisplayName
        End If
        Return oNeedle.SafeMessage(Text, Caption, Buttons, Icon, Nothing)
    End Function


    Private Sub oConsole__FormActivate() Handles oConsole._FormActivate
        Try
            frm.Activate()
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub

    Private Sub oConsole__SetSelectedNode(ByVal Node As TreeNodeExtender) Handles oConsole._SetSelectedNode
        Try
            frm.tvTree.SelectedNode = Node
        Catch ex As Exception
        End Try
    End Sub

    Private Sub oConsole__Refresh() Handles oConsole._Refresh
        Try
            frm.Refresh()
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub

    Private Sub oConsole__GetSelectedNode(ByRef Node As TreeNodeExtender) Handles oConsole._GetSelectedNode
        Try
            Node = frm.tvTree.SelectedNode
        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try
    End Sub

    Private Sub oConsole__TreeNodeIconAdd(ByVal Icon As Icon, ByRef Index As Integer) Handles oConsole._TreeNodeIconAdd
        Try
            ' With no icon, Index keeps the value the caller passed in.
            If Icon Is Nothing Then
                Exit Sub
            End If
            Index = frm.tvTree.IconAdd(Icon)
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub

    Private Sub oConsole__TreeIgnoreEvents(ByVal Value As Boolean) Handles oConsole._TreeIgnoreEvents
        Try
            frm.IsIgnoreTreeEvents = Value
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub
    Private Sub InitialiseTreeNode()
        TreeIconIndex = New TreeNodeIconIndex
        TreeIconIndex.Console = oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "console.ico", oNeedle.DefaultIconStyle))
        Dim AppIconName As String
        For i As Integer = 0 To oConsole.ConsoleApplicationCount - 1
            Try
                AppIconName = oConsole.ConsoleApplicationGet(i).Data.ConsoleTreeIconFile
                ' InStrRev returns the 1-based position of the last "\" before the extension. Used
                ' as a 0-based start, it skips the backslash itself. For example,
                ' "C:\Icons\app.ico" finds 9, Substring(9) gives "app.ico", and dropping the last
                ' 4 characters leaves "app". With no backslash, 0 keeps the whole string. A
                ' four-character extension is assumed.
                AppIconName = AppIconName.Substring(InStrRev(AppIconName, "\", AppIconName.Length - 4))
                AppIconName = AppIconName.Substring(0, AppIconName.Length - 4)
                oNeedle.ResourceManager.IconHashTableAppendFromFile(IconHashTable, oConsole.ConsoleApplicationGet(i).Data.ConsoleTreeIconFile, AppIconName)
                TreeIconIndex.Application.Add(oConsole.TreeNodeIconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, AppIconName, oNeedle.DefaultIconStyle)))
            Catch ex As Exception
                oNeedle.Debug.Diagnostic(ex.Message)
                ' -1 is added on any failure, so Application entries stay aligned with console
                ' application indices.
                TreeIconIndex.Application.Add(-1)
            End Try
        Next
        'Add a root node so it can be used later 
        oConsole.TreeNodeAdd(New RootTreeItem)
    End Sub

    Private Sub oConsole__TreeUpdate() Handles oConsole._TreeUpdate
        Try
            frm.SynchroniseTree()
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub
    Private Sub oConsole__TreeUpdateAtNode(ByVal cti As ConsoleTreeItem) Handles oConsole._TreeUpdateAtNode
        Try
            'Might not be visible  on the screen as it may have been updated, in which case the a call to TreeNode.Expand will force its creation
            cti.ResetExtender()
            ' The node is recreated and expanded before the tree is synchronised, so its extender
            ' exists when it is selected.
            cti.Expand(False, Nothing)
            oConsole__TreeUpdate()
            oConsole__SetSelectedNode(cti.Extender)
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub
    Private Sub oConsole__FormWindowLock() Handles oConsole._FormWindowLock
        Try
            ConsoleWindowLock()
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub

    Private Sub oConsole__FormWindowUnlock() Handles oConsole._FormWindowUnlock
        Try
            ConsoleWindowUnlock()
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub
    Public Sub ConsoleWindowLock()
        Try
            oNeedle.WindowManager.WindowLock(frm.tvTree)
            oNeedle.WindowManager.WindowLock(frm.splcMain.Panel2)
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub
    Public Sub ConsoleWindowUnlock()
        Try
            oNeedle.WindowManager.WindowUnlock(frm.tvTree)
            oNeedle.WindowManager.WindowUnlock(frm.splcMain.Panel2)
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub
    Private Sub oConsole__FormOwner(ByRef Owner As IWin32Window) Handles oConsole._FormOwner
        Try
            Owner = frm
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub

    Private Sub oConsole__ConsoleApplicationLogoff(ByRef IsLoggedOff As Boolean, ByVal ConsoleApplication As ConsoleApplication) Handles oConsole._ConsoleApplicationLogoff
        Try
            'Due to the design of the method for console use this method returns boolan value
            'IsLoggedOff indicating success which tells the console if it can remove it's icon in the tree
            Dim Command As CommandLogOnLogOff = ConsoleApplication.ConsoleTreeItem.Commands(0)
            IsLoggedOff = Command.Execute
        Catch ex As Exception
            oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
    End Sub

    Private Sub oConsole__FindNode(ByVal NodeToFindFullPath As String, ByRef FoundNode As ConsoleTreeItem) Handles oConsole._FindNode
        FoundNode = FindNode(frm.tvTree.Nodes(0), NodeToFindFullPath)
    End Sub
    ''' <summary>
    ''' This is a depth-first search on TreeNode.FullPath that returns the first match or Nothing.
    ''' Paths are built from displayed node text, so a path taken before a language change may no
    ''' longer match.
    ''' </summary>
    Private Function FindNode(ByVal NodeToSearch As TreeNodeExtender, ByVal NodeToFindFullPath As String) As ConsoleTreeItem
        If NodeToSearch.FullPath = NodeToFindFullPath Then
            Return NodeToSearch.ConsoleTreeItemGet
        End If
        Dim FoundNode As ConsoleTreeItem
        For Each TempNode As TreeNodeExtender In NodeToSearch.Nodes
            If TempNode.FullPath = NodeToFindFullPath Then
                Return TempNode.ConsoleTreeItemGet
            Else
                'Search through child nodes
                For i As Integer = 0 To TempNode.Nodes.Count - 1
                    FoundNode = FindNode(TempNode.Nodes(i), NodeToFindFullPath)
                    If Not FoundNode Is Nothing Then
                        Return FoundNode
                    End If
                Next
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a fresh status strip holding a single translated "ready" label named tslLabelMain.
    ''' </summary>
    Private Sub oConsole__GenerateDefaultStatusStrip(ByRef ss As StatusStrip) Handles oConsole._GenerateDefaultStatusStrip
        Dim StatusStrip As StatusStrip
        Dim ToolStripLabel As ToolStripLabel

        StatusStrip = New StatusStrip
        ToolStripLabel = New ToolStripLabel
        ToolStripLabel.Name = "tslLabelMain"
        ToolStripLabel.Text = oAgora.Translate("@READY")
        StatusStrip.Items.Add(ToolStripLabel)
        ss = StatusStrip
    End Sub
End Module
