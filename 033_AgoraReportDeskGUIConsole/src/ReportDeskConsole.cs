/*
 * Hosts the Report Desk inside the console host. The host's logon becomes a Report Desk user,
 * Initialise loads the document handlers and settings and builds the menus, and TreeNodePopulate
 * puts a root item over the repository. Each command object is kept by ID and tagged on its menu
 * items, and the commands read the console's state back through the public properties, above all
 * the selected tree item. The selection and the cut item are the shared state: NodeCut and
 * NodePaste call SetMenu to re-enable Paste and Launch, and Logoff clears both. MakeMenus reads
 * the user for the debug menu and AlertOptions needs the settings manager, so both depend on Logon
 * and Initialise having run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Agora.Console;
using Agora.Needle;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Common.Logging;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Documents.Alert;
using Agora.ReportDesk.GUI.Console.Alert;
using Agora.ReportDesk.GUI.Console.Launch;
using Agora.ReportDesk.GUI.Console.MenuCommandHandlers;
using Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug;
using Agora.ReportDesk.GUI.Console.Settings;

namespace Agora.ReportDesk.GUI.Console
{
    /// <summary>
    /// The Report Desk application of the Vision Console: signs the console's user on to the
    /// Report Desk, shows the repository under a root node, keeps the selection and runs the menu
    /// commands on it.
    /// </summary>
    public sealed class ReportDeskConsole : ConsoleApplication
    {
        public const string InternalName = "ReportDesk";

        /// <summary>
        /// Gives access to the Agora gateway, the resources and the help display.
        /// </summary>
        private readonly Agora.Needle.Main _needle = new Agora.Needle.Main();
        private ConsoleDetail _consoleDetails;
        private ReportDeskUser _user;
        /// <summary>
        /// The text of the last logon outcome, returned by Message; empty after a successful logon.
        /// </summary>
        private string _message = "";
        private ReportDeskTreeNode _rootTreeNode;
        private ReportDeskTreeNode _selectedTreeNode;
        /// <summary>
        /// Set by NodeCut and cleared by NodePaste and Logoff; nothing moves until the paste.
        /// </summary>
        private ReportDeskTreeNode _cutTreeNode;
        private ReportDeskSettingsManager _settingsManager;
        private ReportDeskLaunchManager _launchManager;
        private readonly ReportDeskLogger _logger = new ReportDeskLogger();
        /// <summary>
        /// Each command by its ID, filled by MakeMenus; TreeNodeDoubleClicked runs Launch from
        /// here.
        /// </summary>
        private readonly Dictionary<string, Command> _commands = new Dictionary<string, Command>();
        private MenuStrip _menuStrip;
        private ToolStrip _toolStrip;
        private StatusStrip _statusStrip;
        private ContextMenuStrip _treeMenu;
        private UserControl _displayPanel;

        public ReportDeskConsole() : base(InternalName)
        {
            _launchManager = new ReportDeskLaunchManager(this);
            // The tree menu exists from construction, so TreeMenu is never null; MakeMenus empties
            // and refills it.
            _treeMenu = new ContextMenuStrip();
        }

        #region What the commands use

        public Agora.Gateway.csAgora oAgora
        {
            get { return _needle.Agora.Direct; }
        }

        public Agora.Needle.ResourceManager ResourceManager
        {
            get { return _needle.ResourceManager; }
        }

        public ConsoleDetail ConsoleDetails
        {
            get { return _consoleDetails; }
        }

        public ReportDeskUser User
        {
            get { return _user; }
        }

        public ReportDeskLogger Logger
        {
            get { return _logger; }
        }

        public ReportDeskSettingsManager SettingsManager
        {
            get { return _settingsManager; }
        }

        public ReportDeskLaunchManager LaunchManager
        {
            get { return _launchManager; }
        }

        public ContextMenuStrip TreeMenu
        {
            get { return _treeMenu; }
        }

        public MenuStrip ConsoleMenuStrip
        {
            get { return _menuStrip; }
        }

        public ToolStrip ConsoleToolStrip
        {
            get { return _toolStrip; }
        }

        public StatusStrip StatusStrip
        {
            get { return _statusStrip; }
        }

        public UserControl ConsoleDisplayPanel
        {
            get { return _displayPanel; }
        }

        public ReportDeskTreeNode RootTreeNode
        {
            get { return _rootTreeNode; }
        }

        public ReportDeskTreeNode SelectedTreeNode
        {
            get { return _selectedTreeNode; }
        }

        /// <summary>0 for the root, below 0 for a handler's dynamic item.</summary>
        public int SelectedNodeID
        {
            get { return _selectedTreeNode == null ? 0 : _selectedTreeNode.NodeID; }
        }

        /// <summary>The stored node that is selected; null for the root and dynamic items.</summary>
        public ReportDeskNode SelectedNode
        {
            get
            {
                if (_selectedTreeNode == null || _selectedTreeNode.NodeID <= 0)
                    return null;
                // Read afresh from the data layer on every access, with read access, so each
                // caller gets the stored state at that moment.
                return ReportDeskData.GetNode(_selectedTreeNode.NodeID, _selectedTreeNode.Category, _user, ReportDeskSecurity.SecurityModes.Read);
            }
        }

        /// <summary>The handler of the selected item; null for the root.</summary>
        public ReportDeskBaseDocument SelectedDocument
        {
            get
            {
                if (_selectedTreeNode == null || _selectedTreeNode.Category <= 0)
                    return null;
                return ReportDeskDocuments.getDocument(_selectedTreeNode.Category);
            }
        }

        public void setSelectedReportDeskTreeNode(ReportDeskTreeNode treeNode)
        {
            _selectedTreeNode = treeNode;
            SetMenu();
        }

        /// <summary>A stored document is launched on a double click; folders only expand.</summary>
        public void TreeNodeDoubleClicked(ReportDeskTreeNode treeNode)
        {
            setSelectedReportDeskTreeNode(treeNode);
            // Only items with a positive category that are not folders launch, and the root, with
            // ID 0, never does; the Launch command must already have been registered by MakeMenus.
            if (treeNode.NodeID != 0 && treeNode.Category != ReportDeskFolder.CATEGORY && treeNode.Category > 0)
                _commands[ReportDeskCommandLaunch.CommandID].Execute();
        }

        public ReportDeskTreeNode FindTreeNode(int nodeID)
        {
            return FindTreeNode(_rootTreeNode, nodeID);
        }

        private static ReportDeskTreeNode FindTreeNode(ReportDeskTreeNode parent, int nodeID)
        {
            // The given item is returned when its ID matches; otherwise its children are searched
            // depth first, in order, and the first match wins; null when none matches.
            if (parent == null || parent.NodeID == nodeID)
                return parent;
            for (int i = 0; i < parent.ChildCount(); i++)
            {
                ReportDeskTreeNode found = FindTreeNode(parent.ChildGet(i) as ReportDeskTreeNode, nodeID);
                if (found != null)
                    return found;
            }
            return null;
        }

        /// <summary>Remembers the selected item; NodePaste moves it under the item then selected.</summary>
        public void NodeCut()
        {
            // Needs a stored node, not the root or a dynamic item, and full access to it.
            if (SelectedNode == null)
                throw new Exception(oAgora.Culture.TransMes("@INVALID_SELECT"));
            if (!ReportDeskData.HasSecurityAccess(SelectedNode, _user, ReportDeskSecurity.SecurityModes.Full))
                throw new Exception(oAgora.Culture.TransMes("@ACCESS_DEN"));
            _cutTreeNode = _selectedTreeNode;
            SetMenu();
        }

        public void NodePaste()
        {
            if (_cutTreeNode == null)
                return;
            // With nothing selected the item goes to the top of the repository.
            ReportDeskTreeNode target = _selectedTreeNode ?? _rootTreeNode;
            // Dynamic items cannot take children, and an item cannot be pasted on itself.
            if (target.NodeID < 0 || target.NodeID == _cutTreeNode.NodeID)
                throw new Exception(oAgora.Culture.TransMes("@INVALID_SELECT"));
            // Walking up from the target stops an item from being moved under one of its own
            // descendants.
            for (ConsoleTreeItem up = target; up != null; up = up.Parent)
            {
                if (up == _cutTreeNode)
                    throw new Exception("An item cannot be moved into itself");
            }
            // A non-zero target is the selection itself, so SelectedNode and SelectedDocument
            // describe it; it must accept children and be writable.
            if (target.NodeID != 0)
            {
                ReportDeskNode targetNode = SelectedNode;
                if (!SelectedDocument.GetIsAppendable(targetNode, _user) || !ReportDeskData.HasSecurityAccess(targetNode, _user, ReportDeskSecurity.SecurityModes.Write))
                    throw new Exception(oAgora.Culture.TransMes("@ACCESS_DEN"));
            }
            // Read with full access, moved to the target's ID and saved before the tree changes.
            ReportDeskNode node = ReportDeskData.GetNode(_cutTreeNode.NodeID, _cutTreeNode.Category, _user, ReportDeskSecurity.SecurityModes.Full);
            node.Move(target.NodeID);
            ReportDeskData.UpdateNode(node, _user);
            // The old tree item is removed and the target refreshed to show the node in its new
            // place; the cut item is cleared before SetMenu, so Paste is disabled again.
            ReportDeskConsoleDisplay.removeTreeItem(_cutTreeNode, this);
            _cutTreeNode = null;
            ReportDeskConsoleDisplay.refreshNode(target, _user, this);
            SetMenu();
        }

        /// <summary>
        /// Paste is offered once an item was cut, Launch while the selected file is not open
        /// already; the commands check the rest of the selection themselves.
        /// </summary>
        public void SetMenu()
        {
            Enable(ReportDeskCommandPaste.CommandID, _cutTreeNode != null);
            // Selecting a node whose file is already open disables Launch; selecting nothing
            // leaves it enabled.
            Enable(ReportDeskCommandLaunch.CommandID, _selectedTreeNode == null || !_launchManager.getIsAlreadyLaunched(_selectedTreeNode.NodeID));
        }

        private void Enable(string commandID, bool enabled)
        {
            // The strips are null until MakeMenus has run and are then skipped; the tree menu is
            // included because every command added there has a separate item of its own.
            foreach (ToolStrip strip in new ToolStrip[] { _menuStrip, _treeMenu })
            {
                if (strip == null)
                    continue;
                // Items reaches entries at any depth, such as those in the New submenu under File.
                foreach (ToolStripItem item in Items(strip.Items))
                {
                    // Matching is by the command's ID in the item's tag, so every item of that
                    // command changes together.
                    if (item.Tag is Command && ((Command)item.Tag).ID == commandID)
                        item.Enabled = enabled;
                }
            }
        }

        private static IEnumerable<ToolStripItem> Items(ToolStripItemCollection items)
        {
            // Each item is yielded before its drop-down children, depth first and lazily as the
            // caller iterates.
            foreach (ToolStripItem item in items)
            {
                yield return item;
                if (item is ToolStripDropDownItem)
                {
                    foreach (ToolStripItem child in Items(((ToolStripDropDownItem)item).DropDownItems))
                        yield return child;
                }
            }
        }

        public void FireShowPublishManager()
        {
            ReportDeskCommandPublishingManager.Show(this);
        }

        public ReportDeskDefaultSettings GetDefaultSettings()
        {
            // Each call returns a fresh object with the class defaults for the row and column page
            // breaks.
            return new ReportDeskDefaultSettings(ReportDeskDefaultSettings.DefaultRowsPageBreakValue, ReportDeskDefaultSettings.DefaultColumnsPageBreakValue);
        }

        /// <summary>Settings were applied and saved: the tree is shown again with them.</summary>
        public void settingsChanged()
        {
            if (_rootTreeNode != null)
                ReportDeskConsoleDisplay.refreshNode(_rootTreeNode, _user, this);
        }

        public void ShowHelp()
        {
            _needle.Agora.HelpDisplay("ReportDesk");
        }

        /// <summary>Lets a handler's forms and texts be translated by the console's culture.</summary>
        public void AddTranslationHandlingToDoc(ReportDeskBaseDocument doc)
        {
            // Each hookup must be undone with RemoveTranslationHandlingToDoc; until then the
            // document's events keep a reference to this console.
            doc.RequestEngineFormTranslation += TranslateForm;
            doc.RequestEngineTranalation += Translate;
        }

        public void RemoveTranslationHandlingToDoc(ReportDeskBaseDocument doc)
        {
            doc.RequestEngineFormTranslation -= TranslateForm;
            doc.RequestEngineTranalation -= Translate;
        }

        private void TranslateForm(Form form)
        {
            oAgora.Culture.TransWindowsForm(ref form);
        }

        private void Translate(List<TranslationRequest> translations)
        {
            foreach (TranslationRequest request in translations)
                request.TranslatedValue = Translate(request);
        }

        private string Translate(TranslationRequest request)
        {
            // A request that is not a translation passes its key through as the text.
            if (!request.IsTranslation)
                return request.LangKey;
            string[] p = new string[5];
            // Parameters are translated first, recursively, so a parameter can itself be a
            // translation request; at most five are used.
            for (int i = 0; i < request.ParameterCount && i < p.Length; i++)
                p[i] = Translate(request.GetParameterAt(i));
            switch (request.ParameterCount)
            {
                case 0: return oAgora.Culture.TransMes(request.LangKey);
                case 1: return oAgora.Culture.TransMes(request.LangKey, p[0]);
                case 2: return oAgora.Culture.TransMes(request.LangKey, p[0], p[1]);
                case 3: return oAgora.Culture.TransMes(request.LangKey, p[0], p[1], p[2]);
                case 4: return oAgora.Culture.TransMes(request.LangKey, p[0], p[1], p[2], p[3]);
                // Five or more parameters all end up here, so the sixth and later ones are
                // dropped: a request with seven parameters is translated with the first five.
                default: return oAgora.Culture.TransMes(request.LangKey, p[0], p[1], p[2], p[3], p[4]);
            }
        }

        /// <summary>
        /// Hands a new task (a handler's schedule buffer) to the alert manager set in the alert
        /// settings, to run at the given times.
        /// </summary>
        public void ScheduleAlertTask(string taskBuffer, List<DateTime> times)
        {
            AlertIntergrationOptions options = AlertOptions();
            Agora.Common.Alert.Tasks.Alert_Task task = new Agora.Common.Alert.Tasks.Alert_Task();
            // The handler's buffer becomes the task's content, and each time gets its own pending
            // schedule with a new unique ID; an empty list adds a task without schedules.
            task.Set_SentBuffer(taskBuffer);
            foreach (DateTime time in times)
                task.Schedules.AddNew(new Agora.Common.Alert.Alert_Schedule(time, "", (int)Agora.Common.Alert.Alert_Schedule.StatType.Is_Pending, (double)ReportDeskCommon.UniqueID()));
            // Server and port come from the alert settings.
            AlertTaskManager.Instance.Add(task, options.Server, options.Port);
        }

        /// <summary>Runs a task the alert manager holds already, and follows it.</summary>
        public void ScheduleAlertTask(int taskID, List<DateTime> times)
        {
            AlertIntergrationOptions options = AlertOptions();
            Agora.Common.Alert.AlertRequest request = new Agora.Common.Alert.AlertRequest(Agora.Common.Alert.RequestTypes.RequestData);
            request.ComputerName = options.Server;
            request.Port = options.Port;
            request.Add("Execute Me", "" + taskID);
            // Any reply other than exactly "OK" is a failure, and the task is then not followed.
            if (Agora.Common.Alert.Common.SendRequest(request) != "OK")
                throw new Exception("Failed To Execute Alert Task");
            AlertTaskManager.Instance.Attach(taskID, "" + taskID, options.Server, options.Port);
        }

        private AlertIntergrationOptions AlertOptions()
        {
            // The settings entry is cast to the alert settings type; Initialise must have created
            // the settings manager first.
            AlertIntergrationOptions options = new AlertIntergrationOptions();
            ((ReportDeskAlertSettings)_settingsManager["Alert"]).PopulateAlertOptions(options);
            return options;
        }

        #endregion

        #region ConsoleApplication

        public override void ConsolePass(ConsoleDetail Console)
        {
            // Keeps the console host's details for the commands.
            _consoleDetails = Console;
        }

        public override void ConsoleApplicationPass(ConsoleApplication ConsoleApplication)
        {
        }

        /// <summary>The Report Desk user is the one signed on to the console.</summary>
        public override ConsoleApplicationLogonResult IsLoggedOnWhenConsoleInitialises()
        {
            return Logon();
        }

        public override ConsoleApplicationLogonResult Logon()
        {
            try
            {
                // Without a console logon the Report Desk refuses, giving the translated logon
                // message as the reason.
                if (!oAgora.Users.LogonDone)
                {
                    _message = oAgora.Culture.TransMes("@LOGON");
                    return ConsoleApplicationLogonResult.Failed;
                }
                // The user is built from the console's logon code and its simple hash, in the
                // Vision logon mode.
                _user = new ReportDeskUser(oAgora.Users.LogonUserCode, oAgora.Users.LogonUserHashSimple, true, LogonMode.IsVision);
                _message = "";
                return ConsoleApplicationLogonResult.Succeeded;
            }
            catch (Exception ex)
            {
                // Any failure while signing on is logged and reported as unavailable rather than
                // failed, with the exception's message.
                _message = ex.Message;
                _logger.add("Logon", ex.Message, ex.StackTrace);
                return ConsoleApplicationLogonResult.Unavailable;
            }
        }

        public override bool Logoff()
        {
            // While a launched file is still open the logoff is refused and nothing is cleared.
            if (_launchManager.getAreFilesRunning())
                return false;
            // The root tree item is kept; only the user, the selection and the cut item go.
            _user = null;
            _selectedTreeNode = null;
            _cutTreeNode = null;
            return true;
        }

        public override bool IsLoggedOn
        {
            get { return _user != null; }
        }

        public override string Message()
        {
            return _message;
        }

        /// <summary>Loads the document handlers and the settings, and makes the menus.</summary>
        public override void Initialise()
        {
            // Handlers are loaded from the folder holding the assembly of ReportDeskDocuments; a
            // failed load is only logged, and initialisation carries on.
            ReportDeskResult loaded = ReportDeskDocuments.loadDocuments(Path.GetDirectoryName(typeof(ReportDeskDocuments).Assembly.Location));
            if (!loaded.Success)
                _logger.add("Document Handlers", loaded.ErrorMessage);

            _settingsManager = new ReportDeskSettingsManager(SettingsFile());
            _settingsManager.Add(new ReportDeskAlertSettings());
            _settingsManager.Add(new ReportDeskPortalSettings());
            // Each registered handler may add its own settings; a handler whose settings cannot be
            // made is skipped, so it does not stop the rest.
            for (int i = 0; i < ReportDeskDocuments.RegisteredDocumentCount; i++)
            {
                try
                {
                    ReportDeskSettingsHandler handler = ReportDeskDocuments.getRegisteredDocumentAt(i).GetSettingsHandler();
                    if (handler != null)
                        _settingsManager.Add(handler);
                }
                catch (Exception) { }
            }
            // Loading waits until all settings handlers are added, so each one is present when the
            // file is read.
            _settingsManager.LoadFromFile();

            // The menus read the user for the debug menu, so Logon must come first for an
            // administrator to see it.
            MakeMenus();
            AlertTaskManager.Instance.Start();
        }

        private static string SettingsFile()
        {
            // The settings are kept per user under the application data folder, in a ReportDesk
            // folder that is created when missing.
            string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ReportDesk");
            Directory.CreateDirectory(folder);
            return Path.Combine(folder, "ReportDeskSettings.xml");
        }

        public override void TreeNodePopulate(ConsoleTreeItem ConsoleTreeItem)
        {
            // Each call makes a new root, hangs it under the console item and fills it from the
            // repository; it becomes the selection without SetMenu being called.
            _rootTreeNode = new ReportDeskTreeNode(0, 0, ReportDeskCommon.ReportDeskTitle, this);
            ConsoleTreeItem.ChildAdd(_rootTreeNode);
            ReportDeskConsoleDisplay.populateFromNode(_rootTreeNode, _user, this);
            _selectedTreeNode = _rootTreeNode;
        }

        public override void Finish()
        {
            AlertTaskManager.Instance.Stop();
            // Launched files are cleaned up when the console closes; IsFinishAllowed refuses the
            // close while any of them is still running.
            _launchManager.cleanUp();
        }

        public override bool IsFinishAllowed()
        {
            return !_launchManager.getAreFilesRunning();
        }

        #endregion

        #region Menus

        private void MakeMenus()
        {
            _menuStrip = new MenuStrip();
            _toolStrip = new ToolStrip();
            _statusStrip = new StatusStrip();
            _displayPanel = new ucPanelLabel(ReportDeskCommon.ReportDeskTitle);
            // Rebuilding clears the tree menu and the command table first, so a second call does
            // not leave duplicate entries.
            _treeMenu.Items.Clear();
            _commands.Clear();

            ToolStripMenuItem file = Menu("@FILE");
            ToolStripMenuItem newItem = Sub(file, "@NEW");
            Add(newItem, new ReportDeskCommandNewFolder(this), true);
            Add(newItem, new ReportDeskCommandImportFiles(this), true);
            Add(newItem, new ReportDeskCommandImportFolder(this), true);
            Add(file, new ReportDeskCommandSaveAs(this), true);
            Add(file, new ReportDeskCommandUpdate(this), true);
            Add(file, new ReportDeskCommandProperties(this), true);

            ToolStripMenuItem edit = Menu("@EDIT");
            Add(edit, new ReportDeskCommandCut(this), true);
            Add(edit, new ReportDeskCommandPaste(this), true);
            Add(edit, new ReportDeskCommandDelete(this), true);
            Add(edit, new ReportDeskCommandRename(this), true);
            // The last argument says whether the command also appears on the tree's context menu;
            // Settings is only in the Edit menu.
            Add(edit, new ReportDeskCommandSettings(this), false);

            ToolStripMenuItem view = Menu("@VIEW");
            Add(view, new ReportDeskCommandPublishingManager(this), false);
            Add(view, new ReportDeskCommandViewLaunchedFiles(this), false);
            Add(view, new ReportDeskCommandViewDrillProfiles(this), false);

            ToolStripMenuItem tools = Menu("@TOOLS");
            Add(tools, new ReportDeskCommandLaunch(this), true);
            Add(tools, new ReportDeskCommandPublish(this), true);
            Add(tools, new ReportDeskCommandPortalHelper(this), true);
            Add(tools, new ReportDeskCommandBulkWizard(this), false);

            ToolStripMenuItem alert = Menu("@ALERT");
            ToolStripMenuItem schedule = Sub(alert, "@SCHEDULE");
            Add(schedule, new ReportDeskCommandAlertScheduleDaily(this), true);
            Add(schedule, new ReportDeskCommandAlertScheduleWeekly(this), true);
            Add(schedule, new ReportDeskCommandAlertScheduleMonthly(this), true);
            Add(alert, new ReportDeskCommandAlertViewTasks(this), true);
            Add(alert, new ReportDeskCommandAlertMaintenance(this), false);

            // The title is passed as plain text rather than an @ key; the menu is shown only to an
            // administrator who was logged on when the menus were made.
            ToolStripMenuItem debug = Menu("Debug");
            Add(debug, new ReportDeskDebugCommandAlertAutomation(this), false);
            Add(debug, new ReportDeskDebugCommandAlertManagment(this), false);
            Add(debug, new ReportDeskDebugCommandColourInfo(this), false);
            Add(debug, new ReportDeskDebugCommandDebugModes(this), false);
            Add(debug, new ReportDeskDebugCommandDocumentHandlers(this), false);
            Add(debug, new ReportDeskDebugCommandMetaDataViewer(this), false);
            Add(debug, new ReportDeskDebugCommandNodeViewer(this), false);
            Add(debug, new ReportDeskDebugCommandOrphanNodeSearch(this), false);
            Add(debug, new ReportDeskDebugCommandSystemSettings(this), false);
            debug.Visible = _user != null && _user.isAdmin;

            ToolStripMenuItem help = Menu("@HELP");
            Add(help, new ReportDeskCommandHelp(this), false);
            // Sets the first enabled states of Paste and Launch.
            SetMenu();
        }

        private ToolStripMenuItem Menu(string key)
        {
            ToolStripMenuItem item = new ToolStripMenuItem(oAgora.Culture.TransMes(key));
            _menuStrip.Items.Add(item);
            return item;
        }

        private ToolStripMenuItem Sub(ToolStripMenuItem parent, string key)
        {
            ToolStripMenuItem item = new ToolStripMenuItem(oAgora.Culture.TransMes(key));
            parent.DropDownItems.Add(item);
            return item;
        }

        /// <summary>A menu entry that runs the command; the tree's menu gets one too where asked.</summary>
        private void Add(ToolStripMenuItem parent, Command command, bool onTreeMenu)
        {
            // A command whose ID is already present replaces the earlier one in the table, though
            // both menu items remain.
            _commands[command.ID] = command;
            // The main menu and the tree menu each get their own item, since a ToolStripItem can
            // belong to only one strip.
            parent.DropDownItems.Add(Item(command));
            if (onTreeMenu)
                _treeMenu.Items.Add(Item(command));
        }

        private static ToolStripMenuItem Item(Command command)
        {
            ToolStripMenuItem item = new ToolStripMenuItem(command.Text);
            item.Tag = command;
            // Clicking runs the command directly; each item closes over its own command.
            item.Click += delegate { command.Execute(); };
            return item;
        }

        #endregion
    }
}
