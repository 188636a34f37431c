/*
 * Builds a Windows Forms navigation tree for a setup screen and runs the user and profile actions
 * started from it. Every node's Tag holds a slash-separated path such as "SETUP/USERS", and the
 * selection helpers find nodes by comparing against these strings. The product list cached by
 * refreshProductList feeds the serialisation and allocation branches, so refreshProductList has to
 * succeed before buildSelectionTree for products to appear. The action methods check which node is
 * selected, read the chosen code from the matching control inside the main panel, call objects
 * obtained from SetupMain, and open modal dialogs. Errors travel through a ref string, where empty
 * means success, and the action methods turn exceptions into that message.
 */
using Agora.Engine;
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Agora.Setup
{
    /// <summary>
    /// Keeps a reference to SetupMain, its culture and a cached product list, and uses them to
    /// build and drive the setup tree.
    /// </summary>
    public class SetupMainCtrl
    {
        /// <summary>
        /// Supplies the culture, the IsMONO flag and the configuration, profile and allocation
        /// objects used by the actions.
        /// </summary>
        public SetupMain oSetup;
        /// <summary>
        /// Copied from oSetup in the constructor and used by the builders to get translated
        /// captions, so tree building depends on the constructor having set it.
        /// </summary>
        private Agora.Gateway.csCulture oCulture;
        /// <summary>
        /// Stays null until refreshProductList assigns it. While it is null, the serialisation and
        /// allocation branches get only their header nodes.
        /// </summary>
        private csDtoProductItem[] productList;

        /// <summary>
        /// An exception while copying the culture, for example from a null oSetup, goes into err
        /// instead of propagating and leaves oCulture null. On success err is not written, so
        /// callers should pass it in empty.
        /// </summary>
        public SetupMainCtrl(SetupMain oSetup,ref string err)
        {
            try
            {
                this.oSetup = oSetup;
                this.oCulture = oSetup.oCulture;
            }
            catch (Exception e)
            {
                err = e.Message;
            }

        }
        /// <summary>
        /// Adds the seven branches as children of an existing node, and the call order fixes their
        /// sibling order. Each builder sets err to "" before doing anything else, so the check
        /// after the sequence sees only the value the last call left.
        /// </summary>
        public void buildSelectionTree(TreeNode root, ref string err)
        {
            err = "";
            buildUserTree(root, ref err);
            buildRemoteUserTree(root, ref err);
            buildUserProfileTree(root, ref err);
            buildSecurityViewTree(root, ref err);
            buildUserSerialisationTree(root, ref err);
            buildUserAllocationTree(root, ref err);
            buildGeneralTree(root, ref err);
            // Any non-empty error is replaced by a single translated generic message, so the
            // specific text is not passed on to the caller.
            if (err != "")
            {
                err = oCulture.TransMes("@ERR_CRITCL_MSG");
            }
        }
        /// <summary>
        /// Same as the TreeNode overload, but it first adds a translated top node tagged "SETUP"
        /// directly to the TreeView. The child tags are written as literals and are not derived
        /// from this node's Tag.
        /// </summary>
        public void buildSelectionTree(TreeView root, ref string err)
        {
            err = "";
            string rootPath = oCulture.TransMesPlus("@SETUP");
            TreeNode node = new TreeNode(rootPath);
            node.Tag = "SETUP";
            root.Nodes.Add(node);

            buildUserTree(node, ref err);
            buildRemoteUserTree(node, ref err);
            buildUserProfileTree(node, ref err);
            buildSecurityViewTree(node, ref err);
            buildUserSerialisationTree(node, ref err);
            buildUserAllocationTree(node, ref err);
            buildGeneralTree(node, ref err);
            if (err != "")
            {
                err = oCulture.TransMes("@ERR_CRITCL_MSG");
            }
        }
        /// <summary>
        /// Adds the users header. Its tag "SETUP/USERS" is the exact string that the user actions
        /// compare against and select.
        /// </summary>
        private void buildUserTree(TreeNode root, ref string err)
        {
            err = "";
            String rootPath = oCulture.TransMesPlus("@USERS");
            TreeNode node = new TreeNode(rootPath);
            node.Tag = "SETUP/USERS";
            root.Nodes.Add(node);
        }
        /// <summary>
        /// Adds the remote users header as a single leaf with no children.
        /// </summary>
        private void buildRemoteUserTree(TreeNode root, ref string err)
        {
            err = "";
            String rootPath = oCulture.TransMesPlus("@USER_REMOTE_S");
            TreeNode node = new TreeNode(rootPath);
            node.Tag = "SETUP/REMOTE";
            root.Nodes.Add(node);
        }

        /// <summary>
        /// Adds the profiles header. Its tag "SETUP/PROFILES" is the string that the profile
        /// actions compare against and select.
        /// </summary>
        private void buildUserProfileTree(TreeNode root, ref string err)
        {
            err = "";
            String rootPath = oCulture.TransMesPlus("@PROFILES");
            TreeNode node = new TreeNode(rootPath);
            node.Tag = "SETUP/PROFILES";
            root.Nodes.Add(node);

        }
        /// <summary>
        /// Adds the security view header as a single leaf with no children.
        /// </summary>
        private void buildSecurityViewTree(TreeNode root, ref string err)
        {
            err = "";
            
            String rootPath = oCulture.TransMesPlus("@SEC_VIEW");
            TreeNode node = new TreeNode(rootPath);
            node.Tag = "SETUP/SECURITY";
            root.Nodes.Add(node);
         }

        /// <summary>
        /// Adds the serialisation header, then one node per visible product. Only products with
        /// more than one module also get a child per module. Example: product Code "P1" with
        /// modules 4 and 7 yields "SETUP/SERIAL/P1", "SETUP/SERIAL/P1/4" and "SETUP/SERIAL/P1/7".
        /// </summary>
        private void buildUserSerialisationTree(TreeNode root, ref string err)
        {
            err = "";
            String rootPath = oCulture.TransMesPlus("@SERIALISATION");
            TreeNode node = new TreeNode(rootPath);
            node.Tag = "SETUP/SERIAL";
            root.Nodes.Add(node);
            // Without a product list only the header node is added.
            if (productList == null)
            {
                return;
            }
            for (int i = 0; i < productList.Length; i++)
            {
                if (productList[i].IsVisible == true)
                {

                    // Products with zero or one module take the else branch and get a product node
                    // with no module children.
                    if (productList[i].Modules.Item.Length > 1)
                    {
                        TreeNode productNode = new TreeNode(productList[i].Description);
                        // node.Tag is typed as object, so the concatenation calls ToString on it
                        // and yields the plain path string.
                        productNode.Tag = node.Tag + "/" + productList[i].Code;
                        node.Nodes.Add(productNode);
                        for (int j = 0; j < productList[i].Modules.Item.Length; j++)
                        {

                            TreeNode item = null;
                            // Every case of this switch, including the nested one and the default,
                            // builds the same node with the same tag. As a result, every module of
                            // the product gets a child whatever its MapsToApplication or ModuleId.
                            switch (productList[i].Modules.Item[j].MapsToApplication)
                            {

                                case csEngineConstants.LS_APPLICATION.LS_APP_ABS:
                                    item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    item.Tag = node.Tag+"/"+productList[i].Code+"/"+ Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                    productNode.Nodes.Add(item);
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_ADMIN:
                                    item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                    productNode.Nodes.Add(item);
                                    break;

                                case csEngineConstants.LS_APPLICATION.LS_APP_BUDGET:
                                    item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                    productNode.Nodes.Add(item);
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_FIXED:
                                    item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                    productNode.Nodes.Add(item);
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_FORECAST:
                                    item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                    productNode.Nodes.Add(item);
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_PLANNING:
                                    item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                    productNode.Nodes.Add(item);
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_SCORECARD:
                                    item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                    productNode.Nodes.Add(item);
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_NOTSET:
                                    // The cases 4, 8 and 10 and the default all add the same node,
                                    // so the value of ModuleId does not change the outcome here.
                                    switch (productList[i].Modules.Item[j].ModuleId)
                                    {
                                        case 4:
                                            item = new TreeNode(productList[i].Modules.Item[j].Description);
                                            item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                            productNode.Nodes.Add(item);
                                            break;
                                        case 8:
                                            item = new TreeNode(productList[i].Modules.Item[j].Description);
                                            item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                            productNode.Nodes.Add(item);
                                            break;
                                        case 10:
                                            item = new TreeNode(productList[i].Modules.Item[j].Description);
                                            item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                            productNode.Nodes.Add(item);
                                            break;
                                        default:
                                            item = new TreeNode(productList[i].Modules.Item[j].Description);
                                            item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                            productNode.Nodes.Add(item);
                                            break;
                                    }
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_VISION:
                                case csEngineConstants.LS_APPLICATION.LS_MENU:
                                case csEngineConstants.LS_APPLICATION.LS_APP_EVOLUTION:
                                case csEngineConstants.LS_APPLICATION.LS_LOCALBROWSE:
                                default:
                                    item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId);
                                    productNode.Nodes.Add(item);
                                    break;
                            }
                        }
                    }
                    else
                    {
                        // A single-module product appears as one leaf with the same path form as a
                        // multi-module product node, for example "SETUP/SERIAL/P1".
                        TreeNode productNode = new TreeNode(productList[i].Description);
                        productNode.Tag = node.Tag + "/" + productList[i].Code;
                        node.Nodes.Add(productNode);
                    }
                }
            }
        }
        /// <summary>
        /// Adds the allocation header and, unlike the serialisation branch, a node for every
        /// visible product. Multi-module products get per-module children whose tags end in "/-1".
        /// Single-module products instead get children for recognised application slots of their
        /// only module.
        /// </summary>
        private void buildUserAllocationTree(TreeNode root, ref string err)
        {
            err = "";

            String rootPath = oCulture.TransMesPlus("@USER_ALLOC");
            TreeNode node = new TreeNode(rootPath);
            node.Tag = "SETUP/ALLOCATION";
            root.Nodes.Add(node);
            // Without a product list only the header node is added.
            if (productList == null)
            {
                return;
            }
            for (int i = 0; i < productList.Length; i++)
            {
                if (productList[i].IsVisible == true)
                {
                    TreeNode productNode = new TreeNode(productList[i].Description);
                    productNode.Tag = node.Tag + "/" + productList[i].Code;
                    node.Nodes.Add(productNode);
                    // With more than one module the children are modules. Otherwise they are
                    // application slots, so the tag formats of the two cases differ.
                    if (productList[i].Modules.Item.Length > 1)
                    {

                        for (int j = 0; j < productList[i].Modules.Item.Length; j++)
                        {
                            // A module flagged UserAllocSuppress gets no node in this branch,
                            // although the serialisation branch still lists it.
                            if (productList[i].Modules.Item[j].UserAllocSuppress == false)
                            {
                                bool skip = false;
                                // Admin-mapped modules are always left out. Fixed-mapped modules
                                // are left out only when SerialKey equals "", and a null SerialKey
                                // does not equal "", so such a module stays in. All other mappings
                                // are kept.
                                switch (productList[i].Modules.Item[j].MapsToApplication)
                                {
                                    case csEngineConstants.LS_APPLICATION.LS_APP_ADMIN:
                                        skip = true;
                                        break;
                                    case csEngineConstants.LS_APPLICATION.LS_APP_FIXED:
                                        if (productList[i].Modules.Item[j].SerialKey == "")
                                        {
                                            skip = true;
                                        }
                                        break;
                                }
                                if (skip == false)
                                {
                                    TreeNode item = new TreeNode(productList[i].Modules.Item[j].Description);
                                    // Example: product "P1", module 7 gives
                                    // "SETUP/ALLOCATION/P1/7/-1". The trailing segment sets these
                                    // tags apart from the application-slot tags below.
                                    item.Tag = node.Tag + "/" + productList[i].Code + "/" + Convert.ToString(productList[i].Modules.Item[j].ModuleId) + "/-1";
                                    productNode.Nodes.Add(item);

                                }
                            }
                        }

                    }
                    else
                    {
                        // Add the application nodes
                        csDtoProductModuleItem module = productList[i].Modules.Item[0];
                        // Only the length of the module's Application array is used. Each index k
                        // is cast to LS_APPLICATION, and only the five listed values produce a
                        // node. Example: with a length of 3, indexes 0 to 2 are tried and any that
                        // match none of the five cases are skipped.
                        for (int k = 0; k < module.Application.Length; k++)
                        {
                            TreeNode app = null;
                            switch ((csEngineConstants.LS_APPLICATION)k)
                            {
                                case csEngineConstants.LS_APPLICATION.LS_APP_EXCEL:
                                    app = new TreeNode(oCulture.TransMesPlus("@EXCEL"));
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_WORD:
                                    app = new TreeNode(oCulture.TransMesPlus("@WORD_MS"));
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_EXECUTIVE:
                                    app = new TreeNode(oCulture.TransMesPlus("@VISION_EXEC"));
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_PLANNING:
                                    app = new TreeNode(oCulture.TransMesPlus("@BGT_CAPTION1"));
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APP_EVOLUTION:
                                    app = new TreeNode(oCulture.TransMesPlus("@FENTENO_QY_SRV"));
                                    break;
                            }
                            if (app != null)
                            {
                                // The slot index becomes the last segment, for example
                                // "SETUP/ALLOCATION/P1/3", with no "/-1" suffix.
                                app.Tag = productNode.Tag + "/" + Convert.ToString(k);
                                productNode.Nodes.Add(app);
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Builds a DataLink header with a "Product Views" child and one node per visible product,
        /// using fixed English captions. It reads productList without a null check, so it needs a
        /// product list loaded first. The two branches of the module-count test add identical
        /// nodes.
        /// </summary>
        private void buildDataLinkTree (TreeNode root, ref string err)
        {
            err = "";

            TreeNode node = new TreeNode("DataLink");
            node.Tag = "SETUP/DataLink";
            root.Nodes.Add(node);
            TreeNode forProducts = new TreeNode("Product Views");
            forProducts.Tag = node.Tag + "/ProductViews";
            node.Nodes.Add(forProducts);
            for (int i = 0; i < productList.Length; i++)
            {
                if (productList[i].IsVisible == true)
                {

                    if (productList[i].Modules.Item.Length > 1)
                    {
                        TreeNode productNode = new TreeNode(productList[i].Description);
                        productNode.Tag = forProducts.Tag + "/" + productList[i].Code;
                        forProducts.Nodes.Add(productNode);

                    }
                    else
                    {
                        TreeNode productNode = new TreeNode(productList[i].Description);
                        productNode.Tag = forProducts.Tag + "/" + productList[i].Code;
                        forProducts.Nodes.Add(productNode);
                    }

                }
            }

        }

        /// <summary>
        /// Adds a "General" header with two fixed English children, "Client Setup" and "Logging
        /// Details". The clientNode variable is reused for the second child after the first has
        /// been added.
        /// </summary>
        private void buildGeneralTree(TreeNode root, ref string err)
        {
            err = "";
            TreeNode node = new TreeNode("General");
            node.Tag = "SETUP/General";
            root.Nodes.Add(node);
            TreeNode clientNode = new TreeNode("Client Setup");
            clientNode.Tag = node.Tag + "/ClientSetup";
            node.Nodes.Add(clientNode);
            clientNode = new TreeNode("Logging Details");
            clientNode.Tag = node.Tag + "/LoggingDetails";
            node.Nodes.Add(clientNode);
        }

        /// <summary>
        /// Asks SetupMain for the allocation object and then for its product list, stopping at the
        /// first error. The tree shows a changed list only after it is rebuilt.
        /// </summary>
        public void refreshProductList (ref string err)
        {
            err = "";
            UserAllocation oUserAllocation = oSetup.getUserAllocationObject(ref err);
            if (err != "") return;
            // productList is assigned before err is checked, so a failing getProductList still
            // replaces the cached list with whatever it returned.
            productList = oUserAllocation.getProductList(ref err);
            if (err != "") return;
            // ok we have the product list...
        }

        /// <summary>
        /// Searches depth-first through each top-level node and then its descendants, and selects
        /// the first node in pre-order whose Tag equals path. If nothing matches, the current
        /// selection is left unchanged. A null Tag never matches, while a Tag that is not a string
        /// makes the cast throw.
        /// </summary>
        public void selectTreeNode(TreeView tvSelection, string path)
        {
            
            for (int i = 0; i < tvSelection.Nodes.Count; i++)
            {
                if (((string)tvSelection.Nodes[i].Tag) == path)
                {
                    tvSelection.SelectedNode = tvSelection.Nodes[i];
                    return;
                }
                // There are children
                if ((tvSelection.Nodes[i].Nodes.Count > 0))
                {
                    // Search them..
                    if (selectTreeNode(tvSelection, path, tvSelection.Nodes[i]) == true)
                    {
                        return;

                    }
                }
            }
        }

        /// <summary>
        /// Recursive step of the search. It returns true as soon as a node is selected, which lets
        /// each level above stop scanning its remaining siblings.
        /// </summary>
        public Boolean selectTreeNode(TreeView tvSelection, string key, TreeNode root)
        {
            for (int i = 0; i < root.Nodes.Count; i++)
            {
                if (((string)root.Nodes[i].Tag) == key)
                {
                    tvSelection.SelectedNode = root.Nodes[i];
                    return true;
                }
                // Are there children..
                if ((root.Nodes[i].Nodes.Count > 0))
                {
                    // Check children..
                    if (selectTreeNode(tvSelection, key, root.Nodes[i]))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Uses three cases. With no selection it only selects the users node, so the user has to
        /// invoke the action again. On the users node it opens the edit dialog for the user chosen
        /// in the panel. On any other node it moves the selection to the users node.
        /// </summary>
        public void editUser(TreeView tvSelection, Panel mainPanel, ref string err)
        {
            err = "";
            try
            {
                if (tvSelection.SelectedNode == null)
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }
                else if (((string)tvSelection.SelectedNode.Tag) == "SETUP/USERS")
                {
                    string code = null;
                    for (int i = 0; i < mainPanel.Controls.Count; i++)
                    {

                        // Matches on the exact full type name, so a subclass of
                        // ctlUserConfiguration would not be found. The first match ends the scan.
                        if (mainPanel.Controls[i].GetType().FullName == "Agora.Setup.ctlUserConfiguration")
                        {
                            code = ((ctlUserConfiguration)mainPanel.Controls[i]).getSelectedUserCode();
                            break;
                        }
                    }

                    // A null code means either no user control is in the panel or no user is
                    // selected, and in both cases nothing happens.
                    if (code != null)
                    {
                        UserConfiguration oUserConfiguration = oSetup.getUserConfigurationObject(ref err); 
                        if (err != "") throw new Exception(err);
                        frmUserConfigurationEditUserEvo1 form = oUserConfiguration.editUserForm(code, ref err);
                        // A Form-typed variable is needed because a ref argument must have exactly
                        // the parameter's declared type.
                        Form tmpForm = form;

                        // The form is translated with the fixed LS_ENG language, while
                        // assignProfile uses the current culture's language.
                        oUserConfiguration.oCulture.TransWindowsForm(ref tmpForm, Agora.Engine.csEngineConstants.LS_LANGUAGE.LS_ENG);

                        if (err != "") throw new Exception(err);
                        // A form shown with ShowDialog is not disposed when it closes, so it is
                        // disposed explicitly once the dialog returns.
                        form.ShowDialog();
                         form.Dispose();
                    }
                }
                else
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }

            }
            catch (Exception e)
            {
                err = e.Message;

            }
        }

        /// <summary>
        /// Uses the same selection cases as editUser. From the users node it removes the user
        /// chosen in the panel, and this code shows no confirmation prompt first.
        /// </summary>
        public void deleteUser(TreeView tvSelection, Panel mainPanel, ref string err)
        {
            err = "";
            try
            {
                if (tvSelection.SelectedNode == null)
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }
                else if (((string)tvSelection.SelectedNode.Tag) == "SETUP/USERS")
                {
                    string code = null;
                    for (int i = 0; i < mainPanel.Controls.Count; i++)
                    {
                        if (mainPanel.Controls[i].GetType().FullName == "Agora.Setup.ctlUserConfiguration")
                        {
                            code = ((ctlUserConfiguration)mainPanel.Controls[i]).getSelectedUserCode();
                            break;
                        }
                    }

                    if (code != null)
                    {

                        UserConfiguration oUserConfiguration = oSetup.getUserConfigurationObject(ref err);
                        if (err != "") throw new Exception(err);
                        oUserConfiguration.removeUser(code, ref err);
                        if (err != "") throw new Exception(err);
                    }
                }
                else
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Uses the same selection cases as editUser. From the users node it calls clearUser for
        /// the user chosen in the panel.
        /// </summary>
        public void clearUser(TreeView tvSelection, Panel mainPanel, ref string err)
        {
            err = "";
            try
            {
                if (tvSelection.SelectedNode == null)
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }
                else if (((string)tvSelection.SelectedNode.Tag) == "SETUP/USERS")
                {
                    string code = null;
                    for (int i = 0; i < mainPanel.Controls.Count; i++)
                    {
                        if (mainPanel.Controls[i].GetType().FullName == "Agora.Setup.ctlUserConfiguration")
                        {
                            code = ((ctlUserConfiguration)mainPanel.Controls[i]).getSelectedUserCode();
                            break;
                        }
                    }

                    if (code != null)
                    {

                        UserConfiguration oUserConfiguration = oSetup.getUserConfigurationObject(ref err);
                        if (err != "") throw new Exception(err);
                        oUserConfiguration.clearUser(code, ref err);
                        if (err != "") throw new Exception(err);
                    }
                }
                else
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }
        /// <summary>
        /// Unlike the other user actions, it does not stop after moving the selection to the users
        /// node. It asks a translated Yes/No question and clears all users only when the answer is
        /// Yes.
        /// </summary>
        public void clearAllUser(TreeView tvSelection, ref string err)
        {
            err = "";
            try
            {
                if (tvSelection.SelectedNode == null)
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }
                else if (((string)tvSelection.SelectedNode.Tag) != "SETUP/USERS")
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }
                UserConfiguration oUserConfiguration = oSetup.getUserConfigurationObject(ref err);
                if (MessageBox.Show(oSetup.oCulture.TransMesPlus("@CLEAR_ALL_USR?"), oSetup.oCulture.TransMesPlus("@CLEAR_ALL"), MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    oUserConfiguration.clearAllUser(ref err);
                    if (err != "") throw new Exception(err);

                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Always moves the selection to the users node first and then opens the add-user dialog,
        /// whatever was selected before.
        /// </summary>
        public void addUser(TreeView tvSelection, ref string err)
        {
            err = "";
            try
            {
                selectTreeNode(tvSelection, "SETUP/USERS");
                UserConfiguration oUserConfiguration = oSetup.getUserConfigurationObject(ref err);
                if (err != "") throw new Exception(err);
                frmUserConfigurationEditUserEvo1 form = oUserConfiguration.addUserForm(ref err);
                Form tmpForm = form;
                // The form is translated with the fixed LS_ENG language before err from
                // addUserForm is examined.
                oUserConfiguration.oCulture.TransWindowsForm(ref tmpForm, Agora.Engine.csEngineConstants.LS_LANGUAGE.LS_ENG);

                if (err != "") throw new Exception(err);
                form.ShowDialog();
                form.Dispose();
            }
            catch (Exception e)
            {
                err = e.Message;

            }
        }

        /// <summary>
        /// Opens the new-profile dialog seeded with the profile returned for "Guest", with its Code
        /// and Description blanked and the form marked as new. Translation of the form is skipped
        /// when running under IsMONO.
        /// </summary>
        public void addProfile(TreeView tvSelection, ref string err)
        {
            err = "";
            try
            {
                selectTreeNode(tvSelection, "SETUP/PROFILES");
                UserProfile oUserProfile = oSetup.getUserProfileObject(ref err);
                if (err != "") throw new Exception(err);
                frmUserProfileEdit form = oUserProfile.addProfileForm(ref err);
                if (oSetup.oLibrary.IsMONO == false)
                {
                    Form tmpForm = form;
                    oUserProfile.oCulture.TransWindowsForm(ref tmpForm, Agora.Engine.csEngineConstants.LS_LANGUAGE.LS_ENG);
                }

                // The err from getProfile is examined only after the profile has been changed and
                // handed to the form.
                csDtoUserProfileItem profile = oUserProfile.getProfile("Guest", ref err);
                profile.Code = "";
                profile.Description = "";
                form.setIsNew(true);
                form.setUserProfile(profile);
                if (err != "") throw new Exception(err);
                form.ShowDialog();
                form.Dispose();
            }
            catch (Exception e)
            {
                err = e.Message;

            }
        }

        /// <summary>
        /// Uses the same three selection cases as editUser, but for the profiles node and the
        /// ctlUserProfile control. Here err from editProfileForm is checked before the form is
        /// translated.
        /// </summary>
        public void editProfile(TreeView tvSelection, Panel mainPanel, ref string err)
        {
            err = "";
            try
            {
                if (tvSelection.SelectedNode == null)
                {
                    selectTreeNode(tvSelection, "SETUP/PROFILES");
                }
                else if (((string)tvSelection.SelectedNode.Tag) == "SETUP/PROFILES")
                {
                    string code = null;
                    for (int i = 0; i < mainPanel.Controls.Count; i++)
                    {

                        if (mainPanel.Controls[i].GetType().FullName == "Agora.Setup.ctlUserProfile")
                        {
                            code = ((ctlUserProfile)mainPanel.Controls[i]).getSelectedProfileCode();
                            break;
                        }
                    }

                    if (code != null)
                    {
                        UserProfile oUserProfile = oSetup.getUserProfileObject(ref err);
                        if (err != "") throw new Exception(err);

                        frmUserProfileEdit form = oUserProfile.editProfileForm(code, ref err);
                        if (err != "") throw new Exception(err);

                        Form tmpForm = form;

                        oUserProfile.oCulture.TransWindowsForm(ref tmpForm, Agora.Engine.csEngineConstants.LS_LANGUAGE.LS_ENG);
                        form.ShowDialog();
                        form.Dispose();
                    }
                }
                else
                {
                    selectTreeNode(tvSelection, "SETUP/PROFILES");
                }

            }
            catch (Exception e)
            {
                err = e.Message;

            }
        }

        /// <summary>
        /// Uses the same selection cases as editProfile. From the profiles node it deletes the
        /// profile chosen in the panel.
        /// </summary>
        public void deleteProfile(TreeView tvSelection, Panel mainPanel, ref string err)
        {
            err = "";
            try
            {
                if (tvSelection.SelectedNode == null)
                {
                    selectTreeNode(tvSelection, "SETUP/PROFILES");
                }
                else if (((string)tvSelection.SelectedNode.Tag) == "SETUP/PROFILES")
                {
                    string code = null;
                    for (int i = 0; i < mainPanel.Controls.Count; i++)
                    {
                        if (mainPanel.Controls[i].GetType().FullName == "Agora.Setup.ctlUserProfile")
                        {
                            code = ((ctlUserProfile)mainPanel.Controls[i]).getSelectedProfileCode();
                            break;
                        }
                    }

                    if (code != null)
                    {

                        UserProfile oUserProfile = oSetup.getUserProfileObject(ref err);
                        if (err != "") throw new Exception(err);
                        oUserProfile.deleteUserProfile(code, ref err);
                        if (err != "") throw new Exception(err);
                    }
                }
                else
                {
                    selectTreeNode(tvSelection, "SETUP/PROFILES");
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }

        /// <summary>
        /// Assigns a profile to the user chosen in the panel and acts only when the users node is
        /// selected. With no selection it selects the profiles node, and on any other node it
        /// selects the users node.
        /// </summary>
        public void assignProfile(TreeView tvSelection, Panel mainPanel, ref string err)
        {
            err = "";
            try
            {
                if (tvSelection.SelectedNode == null)
                {
                    selectTreeNode(tvSelection, "SETUP/PROFILES");
                }
                else if (((string)tvSelection.SelectedNode.Tag) == "SETUP/USERS")
                {
                    string code = null;
                    for (int i = 0; i < mainPanel.Controls.Count; i++)
                    {
                        if (mainPanel.Controls[i].GetType().FullName == "Agora.Setup.ctlUserConfiguration")
                        {
                            code = ((ctlUserConfiguration)mainPanel.Controls[i]).getSelectedUserCode();
                            break;
                        }
                    }

                    if (code != null)
                    {

                        UserConfiguration oUserConfiguration = oSetup.getUserConfigurationObject(ref err);
                        if (err != "") throw new Exception(err);
                        // The user admin record is loaded first, because it supplies the current
                        // profile code used to preselect the dialog and is then saved back.
                        csDtoUserAdminItem user = oUserConfiguration.getUserAdmin(code, ref err);
                        if (err != "") throw new Exception(err);

                        frmUserConfigurationProfileSelect form = new frmUserConfigurationProfileSelect(oUserConfiguration);                       
                        Form tmpForm;
                        tmpForm = form;
                        // Translates the dialog with the current culture's language, unlike the
                        // fixed LS_ENG used by the other dialogs.
                        oUserConfiguration.oCulture.TransWindowsForm(ref tmpForm, oCulture.Language);
                        form.setSelectedProfile(user.Profile.Code);
                        // Only an OK result saves anything. Cancelling leaves the user's profile
                        // unchanged.
                        if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                        {

                            // OK --> Set user details
                            user.Profile.Code= form.CODE;
                            // The same user object loaded above, now carrying the newly chosen
                            // profile code, is passed back to be stored.
                            oUserConfiguration.setUserDetails(user, ref err);
                            if (err != "") throw new Exception(err);
                        }


                    }
                }
                else
                {
                    selectTreeNode(tvSelection, "SETUP/USERS");
                }
            }
            catch (Exception e)
            {
                err = e.Message;
            }
        }


    }
}
