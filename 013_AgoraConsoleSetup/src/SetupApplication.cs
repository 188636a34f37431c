/*
 * Hosts the setup tool inside the console: it starts a setup session, wires the setup menu to
 * actions, builds the navigation tree and runs user, profile and serialisation actions against the
 * session's objects. The constructor creates SetupMain, starts a session and attaches a click
 * handler to each tagged menu item; a click passes the item's tag string to runActionEvent, which
 * dispatches to helper methods. Helpers report failure through a ref error string, which the
 * dispatcher turns into an exception and shows in a message box. Tree nodes carry slash-separated
 * tags such as "SETUP/USERS", and the actions find and select nodes by those tags. The product
 * list fetched during Logon decides which product and module nodes appear under the serialisation
 * and allocation branches.
 */
using System;
using System.Windows.Forms;
using Agora.Engine;
using Agora.Setup;
using Agora.Console;
using Agora.Console.Setup.Tree;

namespace Agora.Console.Setup
{
    /// <summary>
    /// Console plug-in for setup. The console hands it the application and console objects through
    /// the two Pass methods, and tree building and node selection use both of them.
    /// </summary>
    public class SetupApplication : ConsoleApplication
    {
        /// <summary>
        /// Session and service object behind every action: menu creation, login and logoff, culture
        /// translation, and the user, profile, allocation and serialisation objects.
        /// </summary>
        private SetupMain _setup;
        /// <summary>
        /// Passed to SessionStart as the session URL; it is empty here and nothing in this class
        /// assigns it.
        /// </summary>
        private string _url = "";
        /// <summary>
        /// Products returned by the allocation object during Logon. It stays null until
        /// refreshProductList succeeds, and while it is null the serialisation and allocation
        /// branches get only their top nodes.
        /// </summary>
        private Agora.Engine.csDtoProductItem[] productList;

        /// <summary>
        /// Set by ConsoleApplicationPass; its ConsoleTreeItem is the root that selectTreeNode
        /// searches, and it is handed to every tree item and to the QUIT logoff call.
        /// </summary>
        private ConsoleApplication _app;
        /// <summary>
        /// Set by ConsolePass; it is used to read and set the selected tree node and to request
        /// logoff.
        /// </summary>
        private ConsoleDetail _console;
        /// <summary>
        /// Reported by IsLoggedOn; only Logon sets it true, and Logoff clears it.
        /// </summary>
        private bool _loggedOn = false;

        /// <summary>
        /// Menu built by SetupMain; its second-level items carry the action tags that
        /// runActionEvent switches on.
        /// </summary>
        private MenuStrip _menu;

        /// <summary>
        /// Control whose runtime type name is checked before reading the selected user or profile
        /// code from it. Any other control type makes the user and profile edit actions return
        /// without doing anything.
        /// </summary>
        internal UserControl _control;

        /// <summary>
        /// Fixes the application name through the base constructor.
        /// </summary>
        public SetupApplication()
            : base("Agora.Console.Setup")
        {
            // SetupMain reports construction failure only through this string, so any non-empty
            // value aborts creation of the whole application.
            string err = "";
            _setup = new SetupMain(ref err);
            // The message text from SetupMain is dropped and replaced by a fixed message.
            if (err != "")
                throw new System.Exception("Cannot initialise Setup");

            //Start a Session
            if (!_setup.isSessionStarted())
                _setup.SessionStart(ref err, _url, "Setup");

            // err may still hold nothing if the session was already started, because SessionStart
            // was skipped.
            if (err != "")
                throw new System.Exception("Cannot Start Session");

            //Setup Menu
            _menu = _setup.createMenu();
            // Must run after createMenu, because it walks _menu.Items.
            setMenuEventHandlers();

        }
        /// <summary>
        /// Stores the console's application object, which is later used as the tree root for node
        /// lookups.
        /// </summary>
        public override void ConsoleApplicationPass(ConsoleApplication ConsoleApplication)
        {
            _app = ConsoleApplication;
        }
        /// <summary>
        /// Stores the console; menu actions that select nodes or log off need this first.
        /// </summary>
        public override void ConsolePass(ConsoleDetail Console)
        {
            _console = Console;
        }
        /// <summary>
        /// Ends the session only if one is running. Menu handlers are detached in the same branch,
        /// so they stay attached when no session exists.
        /// </summary>
        public override void Finish()
        {
            string err = "";

            if (_setup.isSessionStarted())
            {
                _setup.logoff(ref err);
                clearMenuEventHandlers();
            }


            // The exception is thrown after the handlers have already been removed, so a failed
            // logoff still leaves the menu unwired.
            if (err != "")
            {
                throw new Exception("Session did not end correctly");
            }
        }
        /// <summary>
        /// Intentionally has no body; all setup work is done in the constructor and in Logon.
        /// </summary>
        public override void Initialise()
        {
        }

        /// <summary>
        /// Walks two menu levels. Only second-level items with a non-null Tag get the handler. The
        /// foreach casts every entry to ToolStripMenuItem, so a separator or other item type at
        /// either level throws InvalidCastException.
        /// </summary>
        private void setMenuEventHandlers()
        {
            // Top-level items act only as containers; their own clicks are never wired.
            foreach (ToolStripMenuItem menuItem in _menu.Items)
            {
                foreach (ToolStripMenuItem subItem in menuItem.DropDownItems)
                {
                    if (subItem.Tag != null)
                        subItem.Click += new EventHandler(menuClick);
                }
            }
        }
        /// <summary>
        /// Mirror of setMenuEventHandlers. Removing a newly created delegate works because
        /// delegates built from the same instance method on the same target compare equal, so the
        /// earlier subscription is matched and removed.
        /// </summary>
        private void clearMenuEventHandlers()
        {
            foreach (ToolStripMenuItem menuItem in _menu.Items)
            {
                foreach (ToolStripMenuItem subItem in menuItem.DropDownItems)
                {
                    if (subItem.Tag != null)
                        subItem.Click -= new EventHandler(menuClick);
                }
            }
        }
        /// <summary>
        /// The sender must be a ToolStripMenuItem whose Tag is a string. Only tagged items are
        /// wired, so Tag is not null here.
        /// </summary>
        private void menuClick(object sender, EventArgs e)
        {
            ToolStripMenuItem item = (ToolStripMenuItem)sender;
            runActionEvent((string)item.Tag);
        }
        /// <summary>
        /// Central dispatcher. Each helper resets err and fills it on failure; the case then
        /// throws, and the catch shows err. Any other exception is also shown, with whatever err
        /// holds at that moment. Unknown tags fall through to default and do nothing.
        /// </summary>
        private void runActionEvent(string eventName)
        {
            string err = "";
            try
            {
                switch (eventName)
                {
                    case "QUIT":
                        // Asks the console to log this application off. Console-side handling then
                        // reaches Logoff in this class.
                        _console.ConsoleApplicationLogoff(_app);
                        break;
                    case "FENTENO_UNINSTALL":
                        // The form is shown before err is checked, so the dialog appears even when
                        // getFentenoUninstallForm reported a problem.
                        frmFentenoUninstall form = _setup.getFentenoUninstallForm(ref err);

                        form.ShowDialog();
                        if (err != "")
                            throw new Exception(err);
                        break;
                    // Only moves selection to the serialisation node; the node's own content
                    // handles the editing.
                    case "SERIAL_EDIT":
                        //Ensure the Serial Node is Selected
                        selectTreeNode("SETUP/SERIAL");
                        break;
                    // The serialisation node is selected before saving, so the view shows the
                    // serialisation area while it is written to disk.
                    case "SERIAL_SAVE":
                        selectTreeNode("SETUP/SERIAL");
                        Serialisation serialisation = _setup.getSerialisationObject(ref err);
                        if (err != "")
                            throw new Exception(err);
                        serialisation.writeSerialisationToDisk(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "SERIAL_LOAD":
                        selectTreeNode("SETUP/SERIAL");
                        serialisation = _setup.getSerialisationObject(ref err);
                        if (err != "")
                            throw new Exception(err);
                        // The false flag is passed through to readSerialisationFromDisk; its
                        // meaning lies in that method.
                        serialisation.readSerialisationFromDisk(false, ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    // Asks for confirmation with translated text, then clears all serialisation
                    // data and logs in again. A No answer changes nothing.
                    case "SERIAL_CLEAR_ALL":
                        serialisation = _setup.getSerialisationObject(ref err);
                        // TransMes fills the "@CLEAR_ALL%?" template with the translated
                        // "@SERIAL_DETAILS" text as its first argument.
                        if (MessageBox.Show(_setup.oCulture.TransMes("@CLEAR_ALL%?", "@SERIAL_DETAILS", "", "", ""),
                            _setup.oCulture.TransMesPlus("@CLEAR_ALL"),
                            MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            serialisation.serialisationClearAll(true);
                            // Re-login follows the clear, so the session picks up the cleared
                            // serialisation state.
                            _setup.reLogin();
                        }
                        break;
                    case "USER_ADD":
                        addUser(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "USER_EDIT":
                        editUser(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "USER_DELETE":
                        deleteUser(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "USER_CLEAR":
                        clearUser(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "USER_CLEARALL":
                        clearAllUser(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "USER_ALLOC":
                        selectTreeNode("SETUP/ALLOCATION");
                        break;
                    case "USER_WIZARD":
                        // Unlike the single-user forms, which are translated to English, the
                        // import wizard is translated into the session's current language.
                        frmUserImportWizard frmWizard = _setup.getUserImportForm(ref err);
                        if (err != "")
                            throw new Exception(err);
                        Form frmPlain = frmWizard;
                        _setup.oCulture.TransWindowsForm(ref frmPlain, _setup.oCulture.Language);
                        frmWizard.ShowDialog();
                        // The three change flags are set only when the wizard finished rather than
                        // being cancelled. The two selections then move the tree away and back to
                        // the users node.
                        if (!frmWizard.IsCanceled)
                        {
                            _setup.setUserChanged();
                            _setup.setUserProfileChanged();
                            _setup.setRemoteUserChanged();

                            selectTreeNode("SETUP/XXX");
                            selectTreeNode("SETUP/USERS");
                        }
                        // Disposed whether or not the wizard was cancelled, because ShowDialog
                        // does not dispose a modal form on close.
                        frmWizard.Dispose();
                        break;
                    case "PROFILE_ADD":
                        addProfile(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "PROFILE_EDIT":
                        editProfile(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "PROFILE_DELETE":
                        deleteProfile(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    case "PROFILE_ASSIGN":
                        assignProfile(ref err);
                        if (err != "")
                            throw new Exception(err);
                        break;
                    default:
                        break;
                }

            }
            catch (Exception)
            {
                MessageBox.Show(err, "Setup Error");
            }
        }

        /// <summary>
        /// Reflects only the flag kept by Logon and Logoff; it does not query the session.
        /// </summary>
        public override bool IsLoggedOn
        {
            get { return _loggedOn; }
        }

        /// <summary>
        /// Always reports Failed, whatever the session state at console start-up.
        /// </summary>
        public override ConsoleApplicationLogonResult IsLoggedOnWhenConsoleInitialises()
        {
            return ConsoleApplicationLogonResult.Failed;
        }

        /// <summary>
        /// Clears the flag and returns true in every case, whether or not SetupMain's logoff
        /// reported an error; err is ignored for the result.
        /// </summary>
        public override bool Logoff()
        {
            //Logoff from Fenteno
            string err = "";
            _setup.logoff(ref err);

            if (err != "")
                _loggedOn = false;

            _loggedOn = false;
            return true;
        }

        /// <summary>
        /// Starts a session if none is running, shows the login form, then loads the product list
        /// that the tree builders read. Result example: loginForm returns true with err empty, so
        /// the result is Succeeded; loginForm reports any err, so the result is Failed and the
        /// product list is not refreshed.
        /// </summary>
        public override ConsoleApplicationLogonResult Logon()
        {
            string err = "";

            //Start a Session just as a Precaution
            if (!_setup.isSessionStarted())
                _setup.SessionStart(ref err, _url, "Setup");

            // Thrown rather than returned as Failed, so a session failure escapes to the caller of
            // Logon.
            if (err != "")
                throw new System.Exception("Cannot Start Session");

            // loginForm sets both the login outcome and err; err takes precedence over the
            // returned flag.
            _loggedOn =_setup.loginForm(ref err);
            if (err != "")
            {
                _loggedOn = false;
                return ConsoleApplicationLogonResult.Failed;
            }

            //Refresh the Product List
            refreshProductList(ref err);

            if (_loggedOn)
                return ConsoleApplicationLogonResult.Succeeded;
            else
                return ConsoleApplicationLogonResult.Failed;
        }

        /// <summary>
        /// Two-step fetch through the allocation object. If obtaining that object fails,
        /// productList keeps its old value. If getProductList fails, productList is still
        /// overwritten with whatever that call returned before the early return.
        /// </summary>
        private void refreshProductList(ref string err)
        {
            //Get a List of the Valid Products
            //The list has been refreshed in the UserAllocation Object
            err = "";
            UserAllocation userAllocation = _setup.getUserAllocationObject(ref err);
            if (err != "")
                return;
            productList = userAllocation.getProductList(ref err);
            if (err != "")
                return;
        }
        /// <summary>
        /// Fills the console's root item with this application's branches. Any error string from
        /// building is discarded.
        /// </summary>
        public override void TreeNodePopulate(ConsoleTreeItem ConsoleTreeItem)
        {
            //Build The Tree
            string err = "";
            buildSelectionTree(ConsoleTreeItem, ref err);
        }
        /// <summary>
        /// The call order fixes the top-level node order: users, remote users, profiles, security
        /// view, serialisation, allocation, general. Each builder resets err and none sets it, so
        /// err ends empty.
        /// </summary>
        private void buildSelectionTree(ConsoleTreeItem root, ref string err)
        {
            err = "";

            //Build User Tree
            buildUserTree(root, ref err);

            //Build Remote User Tree
            buildRemoteUserTree(root, ref err);

            //Build UserProfile Tree
            buildUserProfileTree(root, ref err);

            //Build SecurityView Tree
            buildSecurityViewTree(root, ref err);

            //Build Serialisation Tree
            buildUserSerialisationTree(root, ref err);

            //Build UserAllocation Tree
            buildUserAllocationTree(root, ref err);

            //Build General Tree
            buildGeneralTree(root, ref err);
        }
        /// <summary>
        /// A single node with no children. Its tag "SETUP/USERS" is what the user actions look for
        /// when checking and forcing the selection.
        /// </summary>
        private void buildUserTree(ConsoleTreeItem root, ref string err)
        {
            err = "";
            // This constructor overload takes the tag directly, whereas the allocation and general
            // builders set nodeTag afterwards; both routes produce a tag that selectTreeNode can
            // match.
            SetupTreeItem item = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@USERS"), "SETUP/USERS");
            root.ChildAdd(item);
        }
        private void buildRemoteUserTree(ConsoleTreeItem root, ref string err)
        {
            err = "";
            SetupTreeItem item = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@USER_REMOTE_S"), "SETUP/REMOTE");
            root.ChildAdd(item);
        }
        private void buildUserProfileTree(ConsoleTreeItem root, ref string err)
        {
            err = "";
            SetupTreeItem item = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@PROFILES"), "SETUP/PROFILES");
            root.ChildAdd(item);
        }
        private void buildSecurityViewTree(ConsoleTreeItem root, ref string err)
        {
            err = "";
            SetupTreeItem item = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@SEC_VIEW"), "SETUP/SECURITY");
            root.ChildAdd(item);
        }
        /// <summary>
        /// Adds "SETUP/SERIAL" and, for each visible product, a child tagged with the product code.
        /// Products with more than one module also get one grandchild per module.
        /// </summary>
        private void buildUserSerialisationTree(ConsoleTreeItem root, ref string err)
        {
            err = "";
            SetupTreeItem item = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@SERIALISATION"), "SETUP/SERIAL");
            root.ChildAdd(item);

            // With no product list loaded, only the top serialisation node is added.
            if (productList == null)
                return;

            //Add a Spot for each Product
            for (int ctr = 0; ctr < productList.Length; ctr++)
            {
                if (productList[ctr].IsVisible)
                {
                    // Example: a visible product with Code "P" and three modules yields
                    // "SETUP/SERIAL/P" plus three children "SETUP/SERIAL/P/<ModuleId>". With one
                    // module, only "SETUP/SERIAL/P" is added.
                    if (productList[ctr].Modules.Item.Length > 1)
                    {
                        SetupTreeItem subitem = new SetupTreeItem(_setup, _console, _app, _menu, productList[ctr].Description, "SETUP/SERIAL/" + productList[ctr].Code);
                        item.ChildAdd(subitem);
                        for (int ctr2 = 0; ctr2 < productList[ctr].Modules.Item.Length; ctr2++)
                        {
                            SetupTreeItem moduleItem = new SetupTreeItem(_setup, _console, _app, _menu, productList[ctr].Modules.Item[ctr2].Description, "SETUP/SERIAL/" + productList[ctr].Code + "/" + Convert.ToString(productList[ctr].Modules.Item[ctr2].ModuleId));
                            subitem.ChildAdd(moduleItem);
                        }
                    }
                    else
                    {
                        SetupTreeItem subitem = new SetupTreeItem(_setup, _console, _app, _menu, productList[ctr].Description, "SETUP/SERIAL/" + productList[ctr].Code);
                        item.ChildAdd(subitem);
                    }
                }
            }
        }
        /// <summary>
        /// Adds "SETUP/ALLOCATION" with a child per visible product. Multi-module products get
        /// module nodes; single-module products get application nodes taken from their only module.
        /// </summary>
        private void buildUserAllocationTree(ConsoleTreeItem root, ref string err)
        {
            err = "";
            SetupTreeItem item = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@USER_ALLOC"));
            item.nodeTag = "SETUP/ALLOCATION";
            root.ChildAdd(item);

            if (productList == null)
                return;

            //Add a Spot for each Valid Product
            for (int ctr = 0; ctr < productList.Length; ctr++)
            {
                if (productList[ctr].IsVisible)
                {
                    // Tag is built from the parent's tag, so product nodes read
                    // "SETUP/ALLOCATION/<Code>".
                    SetupTreeItem productItem = new SetupTreeItem(_setup, _console, _app, _menu, productList[ctr].Description);
                    productItem.nodeTag = item.nodeTag + "/" + productList[ctr].Code;
                    item.ChildAdd(productItem);

                    //Add a Spot for each Valid Module
                    if (productList[ctr].Modules.Item.Length > 1)
                    {
                        for (int ctr2 = 0; ctr2 < productList[ctr].Modules.Item.Length; ctr2++)
                        {
                            SetupTreeItem moduleItem = new SetupTreeItem(_setup, _console, _app, _menu, productList[ctr].Modules.Item[ctr2].Description);
                            // Example: product "P", module 7 gives "SETUP/ALLOCATION/P/7/-1"; the
                            // trailing -1 stands in the position where a single-module product's
                            // application index would go.
                            moduleItem.nodeTag = item.nodeTag + "/" + productList[ctr].Code + "/" + Convert.ToString(productList[ctr].Modules.Item[ctr2].ModuleId) + "/" + "-1"; // -1 Indicates no Application
                            productItem.ChildAdd(moduleItem);
                        }
                    }
                    else
                    {
                        //Add Only the Application Nodes
                        csDtoProductModuleItem module = productList[ctr].Modules.Item[0];
                        // Each array position is cast to LS_APPLICATION, so the index itself
                        // selects the application kind. Positions matching none of the five named
                        // cases leave appItem null and get no node.
                        for (int ctr3 = 0; ctr3 < module.Application.Length; ctr3++)
                        {
                            SetupTreeItem appItem = null;
                            switch ((Agora.Engine.csEngineConstants.LS_APPLICATION)ctr3)
                            {
                                case Agora.Engine.csEngineConstants.LS_APPLICATION.EXCEL:
                                    appItem = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@EXCEL"));
                                    break;
                                case Agora.Engine.csEngineConstants.LS_APPLICATION.WORD:
                                    appItem = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@WORD_MS"));
                                    break;
                                case Agora.Engine.csEngineConstants.LS_APPLICATION.VISION_EXEC:
                                    appItem = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@VISION_EXEC"));
                                    break;
                                case Agora.Engine.csEngineConstants.LS_APPLICATION.BUDGET_EXEC:
                                    appItem = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@BGT_CAPTION1"));
                                    break;
                                case Agora.Engine.csEngineConstants.LS_APPLICATION.SDQ:
                                    appItem = new SetupTreeItem(_setup, _console, _app, _menu, _setup.oCulture.TransMesPlus("@FENTENO_QY_SRV"));
                                    break;
                                default:
                                    break;
                            }

                            if (appItem != null)
                            {
                                // Example: position 2 under product "P" gives
                                // "SETUP/ALLOCATION/P/2", the index rather than the module id.
                                appItem.nodeTag = productItem.nodeTag + "/" + Convert.ToString(ctr3);
                                productItem.ChildAdd(appItem);
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Two fixed children under "SETUP/GENERAL". These captions are literal text, unlike the
        /// other branches, which translate their captions through oCulture.
        /// </summary>
        private void buildGeneralTree(ConsoleTreeItem root, ref string err)
        {
            err = "";
            SetupTreeItem generalItem = new SetupTreeItem(_setup, _console, _app, _menu, "General");
            generalItem.nodeTag = "SETUP/GENERAL";
            root.ChildAdd(generalItem);

            //Nodes on the General Item
            SetupTreeItem clientSetupItem = new SetupTreeItem(_setup, _console, _app, _menu, "Client Setup");
            clientSetupItem.nodeTag = generalItem.nodeTag + "/ClientSetup";
            generalItem.ChildAdd(clientSetupItem);

            SetupTreeItem loggingItem = new SetupTreeItem(_setup, _console, _app, _menu, "Logging Details");
            loggingItem.nodeTag = generalItem.nodeTag + "/LoggingDetails";
            generalItem.ChildAdd(loggingItem);

        }

        /// <summary>
        /// Depth-first, pre-order search from the application's root item; the first node whose tag
        /// equals path becomes the console selection. If no node matches, nothing changes. Every
        /// child visited is cast to SetupTreeItem, so a child of another type throws
        /// InvalidCastException.
        /// </summary>
        public void selectTreeNode(string path)
        {
            //get the root node
            for (int ctr = 0; ctr < _app.ConsoleTreeItem.ChildCount(); ctr++)
            {
                // Checks the node itself before descending, so a parent matching the path wins
                // over any descendant.
                if (((SetupTreeItem)_app.ConsoleTreeItem.ChildGet(ctr)).nodeTag == path)
                {
                    _console.SetSelectedNode(_app.ConsoleTreeItem.ChildGet(ctr).Extender);
                    return;
                }
                // Recursion uses the overload below, and its true result stops the outer loop
                // after the first match.
                if (_app.ConsoleTreeItem.ChildGet(ctr).ChildCount() > 0)
                    if (selectTreeNode(path, _app.ConsoleTreeItem.ChildGet(ctr)))
                        return;
            }
            return;
        }

        /// <summary>
        /// Same search as above, starting at a given item. It returns true once a node has been
        /// selected, so callers can stop early.
        /// </summary>
        public bool selectTreeNode(string key, ConsoleTreeItem root)
        {
            for (int ctr = 0; ctr < root.ChildCount(); ctr++)
            {
                if (((SetupTreeItem)root.ChildGet(ctr)).nodeTag == key)
                {
                    _console.SetSelectedNode(root.ChildGet(ctr).Extender);
                    return true;
                }
                if (root.ChildGet(ctr).ChildCount() > 0)
                    if (selectTreeNode(key, root.ChildGet(ctr)))
                        return true;
            }
            return false;
        }

        /// <summary>
        /// Works only from the users node. If nothing or another node is selected, it selects the
        /// users node and returns without error, so the action has to be invoked again. It then
        /// reads the selected user code from the users control and shows the edit form for that
        /// code.
        /// </summary>
        public void editUser(ref string err)
        {
            err = "";
            try
            {
                if (_console.GetSelectedNode() == null)
                {
                    selectTreeNode("SETUP/USERS");
                    return;
                }

                if (((SetupTreeItem)_console.GetSelectedNode().ConsoleTreeItemGet).nodeTag != "SETUP/USERS")
                {
                    selectTreeNode("SETUP/USERS");
                    return;
                }

                string code = null;
                // The type name is compared as a string before casting, so any other control type
                // leaves code null and the method returns silently.
                if (_control.GetType().FullName == "Agora.Setup.ctlUserConfiguration")
                    code = ((ctlUserConfiguration)_control).getSelectedUserCode();

                if (code == null)
                    return;

                UserConfiguration userConfiguration = _setup.getUserConfigurationObject(ref err);
                if (err != "")
                    throw new Exception(err);

                frmUserConfigurationEditUserEvo1 form = userConfiguration.editUserForm(code, ref err);
                Form frmPlain = form;
                // Translation is fixed to English and is applied before err from editUserForm is
                // checked.
                userConfiguration.oCulture.TransWindowsForm(ref frmPlain, csEngineConstants.LS_LANGUAGE.ENGLISH);
                if (err != "")
                    throw new Exception(err);

                form.ShowDialog();
                form.Dispose();
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Uses the same users-node guard and code lookup as editUser, then removes the user
        /// directly without a confirmation prompt.
        /// </summary>
        public void deleteUser(ref string err)
        {
            err = "";
            try
            {
                if (_console.GetSelectedNode() == null)
                {
                    selectTreeNode("SETUP/USERS");
                    return;
                }

                if (((SetupTreeItem)_console.GetSelectedNode().ConsoleTreeItemGet).nodeTag != "SETUP/USERS")
                {
                    selectTreeNode("SETUP/USERS");
                    return;
                }

                string code = null;
                if (_control.GetType().FullName == "Agora.Setup.ctlUserConfiguration")
                    code = ((ctlUserConfiguration)_control).getSelectedUserCode();

                if (code == null)
                    return;

                UserConfiguration userConfiguration = _setup.getUserConfigurationObject(ref err);
                if (err != "")
                    throw new Exception(err);
                
                userConfiguration.removeUser(code, ref err);                
                if (err != "")
                    throw new Exception(err);
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Uses the same guard and code lookup as editUser, then calls clearUser on the selected
        /// user's code.
        /// </summary>
        public void clearUser(ref string err)
        {
            err = "";
            try
            {
                if (_console.GetSelectedNode() == null)
                {
                    selectTreeNode("SETUP/USERS");
                    return;
                }

                if (((SetupTreeItem)_console.GetSelectedNode().ConsoleTreeItemGet).nodeTag != "SETUP/USERS")
                {
                    selectTreeNode("SETUP/USERS");
                    return;
                }

                string code = null;
                if (_control.GetType().FullName == "Agora.Setup.ctlUserConfiguration")
                    code = ((ctlUserConfiguration)_control).getSelectedUserCode();

                if (code == null)
                    return;

                UserConfiguration userConfiguration = _setup.getUserConfigurationObject(ref err);
                if (err != "")
                    throw new Exception(err);

                userConfiguration.clearUser(code, ref err);
                if (err != "")
                    throw new Exception(err);
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Unlike the single-user actions, a wrong or missing selection only moves the selection to
        /// the users node and carries on. After a Yes on the confirmation, all users are cleared.
        /// </summary>
        public void clearAllUser(ref string err)
        {
            err = "";
            try
            {
                if (_console.GetSelectedNode() == null)
                    selectTreeNode("SETUP/USERS");
                else if (((SetupTreeItem)_console.GetSelectedNode().ConsoleTreeItemGet).nodeTag != "SETUP/USERS")
                    selectTreeNode("SETUP/USERS");

                // err from getUserConfigurationObject is not checked before the confirmation box
                // is shown.
                UserConfiguration userConfiguration = _setup.getUserConfigurationObject(ref err);

                if (MessageBox.Show(_setup.oCulture.TransMesPlus("@CLEAR_ALL_USR?"),
                    _setup.oCulture.TransMesPlus("@CLEAR_ALL"),
                    MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    userConfiguration.clearAllUser(ref err);
                    if (err != "")
                        throw new Exception(err);
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Needs no existing selection; it moves to the users node first and then opens an empty
        /// add-user form.
        /// </summary>
        public void addUser(ref string err)
        {
            err = "";
            try
            {
                //Select The Correct Node
                selectTreeNode("SETUP/USERS");

                UserConfiguration userConfiguration = _setup.getUserConfigurationObject(ref err);
                if (err != "")
                    throw new Exception(err);

                frmUserConfigurationEditUserEvo1 form = userConfiguration.addUserForm(ref err);

                Form frmPlain = form;
                // err is checked after translation, so a failing addUserForm reaches
                // TransWindowsForm with whatever form it returned.
                userConfiguration.oCulture.TransWindowsForm(ref frmPlain, csEngineConstants.LS_LANGUAGE.ENGLISH);
                if (err != "")
                    throw new Exception(err);

                form.ShowDialog();
                form.Dispose();
                return;
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Opens the profile form in new mode, pre-filled from the "Guest" profile with its Code
        /// and Description emptied. The user starts from Guest's settings and must supply a new
        /// code.
        /// </summary>
        public void addProfile(ref string err)
        {
            err = "";
            try
            {
                selectTreeNode("SETUP/PROFILES");

                UserProfile userProfile = _setup.getUserProfileObject(ref err);
                if (err != "")
                    throw new Exception(err);

                frmUserProfileEdit form = userProfile.addProfileForm(ref err);

                Form frmPlain = form;
                userProfile.oCulture.TransWindowsForm(ref frmPlain, csEngineConstants.LS_LANGUAGE.ENGLISH);

                //Display a Blank Profile (By Copying Guests and Clearing out the Code)
                csDtoUserProfileItem profile = userProfile.getProfile("Guest", ref err);
                // These assignments act on the object getProfile returned, before err from that
                // call has been checked.
                profile.Code = "";
                profile.Description = "";
                form.setIsNew(true);
                form.setUserProfile(profile);

                if (err != "")
                    throw new Exception(err);

                form.ShowDialog();
                form.Dispose();
                return;
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Uses the same guard pattern as editUser, applied to "SETUP/PROFILES" and the profiles
        /// control.
        /// </summary>
        public void editProfile(ref string err)
        {
            err = "";
            try
            {
                if (_console.GetSelectedNode() == null)
                {
                    selectTreeNode("SETUP/PROFILES");
                    return;
                }

                if (((SetupTreeItem)_console.GetSelectedNode().ConsoleTreeItemGet).nodeTag != "SETUP/PROFILES")
                {
                    selectTreeNode("SETUP/PROFILES");
                    return;
                }

                //Get the Selected Item Record
                string code = null;
                // Only a control whose runtime type is ctlUserProfile yields a code; otherwise the
                // method returns with err empty.
                if (_control.GetType().FullName == "Agora.Setup.ctlUserProfile")
                    code = ((ctlUserProfile)_control).getSelectedProfileCode();

                if (code == null)
                    return;

                UserProfile userProfile = _setup.getUserProfileObject(ref err);
                if (err != "")
                    throw new Exception(err);

                frmUserProfileEdit form = userProfile.editProfileForm(code, ref err);
                if (err != "")
                    throw new Exception(err);

                Form frmPlain = form;
                userProfile.oCulture.TransWindowsForm(ref frmPlain, csEngineConstants.LS_LANGUAGE.ENGLISH);

                form.ShowDialog();
                form.Dispose();
                return;
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Uses the same profiles-node guard and code lookup as editProfile, then deletes the
        /// profile without a confirmation prompt.
        /// </summary>
        public void deleteProfile(ref string err)
        {
            err = "";
            try
            {
                if (_console.GetSelectedNode() == null)
                {
                    selectTreeNode("SETUP/PROFILES");
                    return;
                }

                if (((SetupTreeItem)_console.GetSelectedNode().ConsoleTreeItemGet).nodeTag != "SETUP/PROFILES")
                {
                    selectTreeNode("SETUP/PROFILES");
                    return;
                }

                string code = null;
                if (_control.GetType().FullName == "Agora.Setup.ctlUserProfile")
                    code = ((ctlUserProfile)_control).getSelectedProfileCode();

                if (code == null)
                    return;

                UserProfile userProfile = _setup.getUserProfileObject(ref err);
                if (err != "")
                    throw new Exception(err);
                userProfile.deleteUserProfile(code, ref err);
                if (err != "")
                    throw new Exception(err);
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Runs from the users node: it reads the selected user's admin record, preselects that
        /// user's current profile in a picker, and saves the new profile code only when the picker
        /// closes with OK.
        /// </summary>
        public void assignProfile(ref string err)
        {
            err = "";
            try
            {
                // With nothing selected this moves to the profiles node. The check below then
                // requires the users node, so a second attempt from there still returns, and the
                // action proceeds only when the users node is selected.
                if (_console.GetSelectedNode() == null)
                {
                    selectTreeNode("SETUP/PROFILES");
                    return;
                }

                if (((SetupTreeItem)_console.GetSelectedNode().ConsoleTreeItemGet).nodeTag != "SETUP/USERS")
                {
                    selectTreeNode("SETUP/USERS");
                    return;
                }

                string code = null;
                if (_control.GetType().FullName == "Agora.Setup.ctlUserConfiguration")
                    code = ((ctlUserConfiguration)_control).getSelectedUserCode();

                if (code == null)
                    return;

                UserConfiguration userConfiguration = _setup.getUserConfigurationObject(ref err);
                if (err != "")
                    throw new Exception(err);
                // err from getUserAdmin is not checked; userAdmin.Profile is dereferenced below.
                csDtoUserAdminItem userAdmin = userConfiguration.getUserAdmin(code, ref err);

                frmUserConfigurationProfileSelect form = new frmUserConfigurationProfileSelect(userConfiguration);

                Form frmPlain = form;
                userConfiguration.oCulture.TransWindowsForm(ref frmPlain, csEngineConstants.LS_LANGUAGE.ENGLISH);

                form.setSelectedProfile(userAdmin.Profile.Code);

                // Cancelling the picker leaves the user's profile unchanged and err empty.
                if (form.ShowDialog() == DialogResult.OK)
                {
                    //Assign the Selected Profile to the user

                    userAdmin.Profile.Code = form.CODE;
                    userConfiguration.setUserDetails(userAdmin, ref err);
                    if (err != "")
                        throw new Exception(err);
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
    }
}
