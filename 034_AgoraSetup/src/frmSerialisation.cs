/*
 * A Windows Forms dialog that lists products and their modules in a tree and shows an editor for
 * the chosen entry's serialisation details. The constructor fills the tree from the Serialisation
 * object's product list. Selecting a node swaps a fresh editor control into the right-hand panel,
 * loaded with that module's data and, when present, the product's large icon. The editor's save
 * event sends the edited data back to the Serialisation object. Context-menu and menu-strip items
 * share handlers for load, save, clear-all and user allocation, and the handlers added in code are
 * removed again in Dispose.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.CommonUI;

namespace Agora.Setup
{
	public class frmSerialisation : System.Windows.Forms.Form
	{
        /// <summary>
        /// Holds at most one child, the current editor, at index 0; tvSerialisationList_AfterSelect
        /// relies on this when it casts Controls[0] to ctlSerialisationEditBase.
        /// </summary>
        private System.Windows.Forms.Panel SerialisationOptionsPanel;
        /// <summary>
        /// Top-level nodes are products tagged with the product Code; child nodes are modules
        /// tagged "Code/ModuleId", for example "ABC/3", which the selection and allocation handlers
        /// split apart again.
        /// </summary>
        private System.Windows.Forms.TreeView tvSerialisationList;
        private System.Windows.Forms.ContextMenu mnuProductTree;
        private System.Windows.Forms.MenuItem menuItem6;
        private System.Windows.Forms.MenuItem mnuSerialisationLoad;
        private System.Windows.Forms.MenuItem mnuSerialisationSave;
        private System.Windows.Forms.MenuItem mnuSerialisationClear;
        private System.Windows.Forms.MenuItem mnuSerialisationAllocation;
        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem saveToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem loadToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem clearAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem userAllocationToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem allocateToolStripMenuItem;
        private System.Windows.Forms.Button cmdClose;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
        /// <summary>
        /// Source of product and module data, and the target for every load, save, clear and
        /// module-save action on this form.
        /// </summary>
        private Serialisation oSerialisation;
        /// <summary>
        /// Supplies the culture used for translated messages and editors, the user allocation form,
        /// and the re-login after a clear-all.
        /// </summary>
        private SetupMain oMain;

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SerialisationOptionsPanel = new System.Windows.Forms.Panel();
            this.tvSerialisationList = new System.Windows.Forms.TreeView();
            this.mnuProductTree = new System.Windows.Forms.ContextMenu();
            this.mnuSerialisationLoad = new System.Windows.Forms.MenuItem();
            this.mnuSerialisationSave = new System.Windows.Forms.MenuItem();
            this.mnuSerialisationClear = new System.Windows.Forms.MenuItem();
            this.menuItem6 = new System.Windows.Forms.MenuItem();
            this.mnuSerialisationAllocation = new System.Windows.Forms.MenuItem();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.saveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.loadToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.clearAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.userAllocationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.allocateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.cmdClose = new System.Windows.Forms.Button();
            this.menuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // SerialisationOptionsPanel
            // 
            this.SerialisationOptionsPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.SerialisationOptionsPanel.Location = new System.Drawing.Point(184, 20);
            this.SerialisationOptionsPanel.Name = "SerialisationOptionsPanel";
            this.SerialisationOptionsPanel.Size = new System.Drawing.Size(475, 432);
            this.SerialisationOptionsPanel.TabIndex = 1;
            // 
            // tvSerialisationList
            // 
            this.tvSerialisationList.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.tvSerialisationList.ContextMenu = this.mnuProductTree;
            this.tvSerialisationList.Location = new System.Drawing.Point(0, 20);
            this.tvSerialisationList.Name = "tvSerialisationList";
            this.tvSerialisationList.Size = new System.Drawing.Size(184, 461);
            this.tvSerialisationList.TabIndex = 2;
            // 
            // mnuProductTree
            // 
            this.mnuProductTree.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuSerialisationLoad,
            this.mnuSerialisationSave,
            this.mnuSerialisationClear,
            this.menuItem6,
            this.mnuSerialisationAllocation});
            // 
            // mnuSerialisationLoad
            // 
            this.mnuSerialisationLoad.Index = 0;
            this.mnuSerialisationLoad.Text = "Load from file";
            this.mnuSerialisationLoad.Click += new System.EventHandler(this.mnuSerialisationLoad_Click);
            // 
            // mnuSerialisationSave
            // 
            this.mnuSerialisationSave.Index = 1;
            this.mnuSerialisationSave.Text = "Save to file";
            this.mnuSerialisationSave.Click += new System.EventHandler(this.mnuSerialisationSave_Click);
            // 
            // mnuSerialisationClear
            // 
            this.mnuSerialisationClear.Index = 2;
            this.mnuSerialisationClear.Text = "Clear All";
            this.mnuSerialisationClear.Click += new System.EventHandler(this.mnuSerialisationClear_Click);
            // 
            // menuItem6
            // 
            this.menuItem6.Index = 3;
            this.menuItem6.Text = "-";
            // 
            // mnuSerialisationAllocation
            // 
            this.mnuSerialisationAllocation.Index = 4;
            this.mnuSerialisationAllocation.Text = "User Allocation";
            this.mnuSerialisationAllocation.Click += new System.EventHandler(this.mnuSerialisationAllocation_Click);
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem1,
            this.userAllocationToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(659, 24);
            this.menuStrip1.TabIndex = 3;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.saveToolStripMenuItem,
            this.loadToolStripMenuItem,
            this.clearAllToolStripMenuItem});
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(36, 20);
            this.toolStripMenuItem1.Tag = "@FILE";
            this.toolStripMenuItem1.Text = "File";
            // 
            // saveToolStripMenuItem
            // 
            this.saveToolStripMenuItem.Name = "saveToolStripMenuItem";
            this.saveToolStripMenuItem.Size = new System.Drawing.Size(141, 22);
            this.saveToolStripMenuItem.Tag = "@FILESAVE&";
            this.saveToolStripMenuItem.Text = "Save to file";
            // 
            // loadToolStripMenuItem
            // 
            this.loadToolStripMenuItem.Name = "loadToolStripMenuItem";
            this.loadToolStripMenuItem.Size = new System.Drawing.Size(141, 22);
            this.loadToolStripMenuItem.Tag = "@FILELOAD&";
            this.loadToolStripMenuItem.Text = "Load from file";
            // 
            // clearAllToolStripMenuItem
            // 
            this.clearAllToolStripMenuItem.Name = "clearAllToolStripMenuItem";
            this.clearAllToolStripMenuItem.Size = new System.Drawing.Size(141, 22);
            this.clearAllToolStripMenuItem.Tag = "@CLEAR_ALL";
            this.clearAllToolStripMenuItem.Text = "Clear All";
            // 
            // userAllocationToolStripMenuItem
            // 
            this.userAllocationToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.allocateToolStripMenuItem});
            this.userAllocationToolStripMenuItem.Name = "userAllocationToolStripMenuItem";
            this.userAllocationToolStripMenuItem.Size = new System.Drawing.Size(96, 20);
            this.userAllocationToolStripMenuItem.Tag = "@USERS_ALLOC";
            this.userAllocationToolStripMenuItem.Text = "User Allocation";
            // 
            // allocateToolStripMenuItem
            // 
            this.allocateToolStripMenuItem.Name = "allocateToolStripMenuItem";
            this.allocateToolStripMenuItem.Size = new System.Drawing.Size(112, 22);
            this.allocateToolStripMenuItem.Tag = "@USER_ALLOC";
            this.allocateToolStripMenuItem.Text = "Allocate";
            // 
            // cmdClose
            // 
            this.cmdClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdClose.Location = new System.Drawing.Point(572, 457);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(75, 21);
            this.cmdClose.TabIndex = 4;
            this.cmdClose.Tag = "@CLOSE";
            this.cmdClose.Text = "cmdClose";
            this.cmdClose.UseVisualStyleBackColor = true;
            // 
            // frmSerialisation
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
            this.ClientSize = new System.Drawing.Size(659, 480);
            this.Controls.Add(this.cmdClose);
            this.Controls.Add(this.tvSerialisationList);
            this.Controls.Add(this.SerialisationOptionsPanel);
            this.Controls.Add(this.menuStrip1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "frmSerialisation";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "@PRODUCT_SERIAL";
            this.Text = "frmSerialisation";
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// The err string is passed through to populateSerialisationTree, so a failure to read the
        /// product list reaches the caller while the form is still created with an empty tree.
        /// </summary>
        public frmSerialisation(Serialisation serialisationObject, SetupMain setupObj, ref string err)
        {
            // Must run first, because the designer creates the controls that the following lines
            // attach handlers to.
            InitializeComponent();
            this.Icon = serialisationObject.icon;
            this.oSerialisation = serialisationObject;
            this.oMain = setupObj;
            tvSerialisationList.AfterSelect += new TreeViewEventHandler(tvSerialisationList_AfterSelect);
            tvSerialisationList.MouseDown +=new MouseEventHandler(tvSerialisationList_MouseDown);
            cmdClose.Click += new EventHandler(cmdClose_Click);
            configureMenuEvents();
            // Runs last, after the AfterSelect handler is attached, so any selection made once the
            // tree is filled opens an editor.
            this.populateSerialisationTree(this.tvSerialisationList, ref err);
        }

        protected override void Dispose( bool disposing )
        {
            if ( disposing )
            {
                // Each removal here mirrors a handler added in the constructor or in
                // configureMenuEvents.
                tvSerialisationList.AfterSelect -= new TreeViewEventHandler(tvSerialisationList_AfterSelect);
                tvSerialisationList.MouseDown -= new MouseEventHandler(tvSerialisationList_MouseDown);
                cmdClose.Click -= new EventHandler(cmdClose_Click);
                this.saveToolStripMenuItem.Click -= new EventHandler(mnuSerialisationSave_Click);
                this.loadToolStripMenuItem.Click -= new EventHandler(mnuSerialisationLoad_Click);
                this.allocateToolStripMenuItem.Click -= new EventHandler(mnuSerialisationAllocation_Click);
                this.clearAllToolStripMenuItem.Click -= new EventHandler(mnuSerialisationClear_Click);

                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        private void configureMenuEvents()
        {
            // The menu-strip items get the same handlers that InitializeComponent attaches to the
            // matching context-menu items, so both menus act identically.
            this.saveToolStripMenuItem.Click += new EventHandler(mnuSerialisationSave_Click);
            this.loadToolStripMenuItem.Click += new EventHandler(mnuSerialisationLoad_Click);
            this.allocateToolStripMenuItem.Click += new EventHandler(mnuSerialisationAllocation_Click);
            this.clearAllToolStripMenuItem.Click += new EventHandler(mnuSerialisationClear_Click);
        }

        /// <summary>
        /// Rebuilds the tree from scratch, so repeated calls don't duplicate nodes; if
        /// getProductList reports an error the tree is left empty.
        /// </summary>
        private void populateSerialisationTree(TreeView tv, ref string err)
        {
            tv.Nodes.Clear();
            
            Engine.csDtoProductItem[] dtoProducts = oSerialisation.getProductList(ref err);
            if(err != "")
            {
                return;
            }
            
            for (int i = 0; i < dtoProducts.Length; i++)
            {
                // Only products with more than one module get child nodes; a product with one or
                // no modules becomes a single leaf node, which the selection handler treats as
                // module 1.
                if (dtoProducts[i].Modules.Item.Length > 1)
                {
                    TreeNode t_Product = new TreeNode(dtoProducts[i].Description);
                    t_Product.Tag = dtoProducts[i].Code;
                    tv.Nodes.Add(t_Product);
                    for (int j=0;j< dtoProducts[i].Modules.Item.Length; j++)
                    {
                        TreeNode t_Type = null;
                        // Every case either adds a node and continues, or breaks to the identical
                        // add after the switch, and values not listed also reach that add, so each
                        // module yields exactly one child node with its Description as text and
                        // "Code/ModuleId" as tag.
                        switch (dtoProducts[i].Modules.Item[j].MapsToApplication)
                        {
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_VxVISION):
                                t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                t_Product.Nodes.Add(t_Type);
                                continue;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_DPC):
                                t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                t_Product.Nodes.Add(t_Type);
                                continue;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_SMALLERTOWN):
                                t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                t_Product.Nodes.Add(t_Type);
                                continue;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_RETAILGENERAL):
                                t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                t_Product.Nodes.Add(t_Type);
                                continue;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_FUELCARD):
                                t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                t_Product.Nodes.Add(t_Type);
                                continue;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_CONNECTIONS):
                                t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                t_Product.Nodes.Add(t_Type);
                                continue;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_E_MONITOR):
                                t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                t_Product.Nodes.Add(t_Type);
                                continue;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_GENERIC):
                                // All ModuleId values, including 4, 8 and 10, add the same node
                                // and continue to the next module.
                                switch (dtoProducts[i].Modules.Item[j].ModuleId)
                                {
                                    case 4:
                                        t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                        t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                        t_Product.Nodes.Add(t_Type);
                                        continue;
                                    case 8:
                                        t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                        t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                        t_Product.Nodes.Add(t_Type);
                                        continue;
                                    case 10:
                                        t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                        t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                        t_Product.Nodes.Add(t_Type);
                                        continue;
                                    default:
                                        t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                                        t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                                        t_Product.Nodes.Add(t_Type);
                                        continue;
                                }                                
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_GATEWAY):
                                break;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_ENGINE):
                                break;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_SETUP):
                                break;
                            case (Engine.csEngineConstants.LS_APPLICATION.LS_METADATA):
                                break;
                        }
                        // Reached by the cases that break and by any application value not listed
                        // above.
                        t_Type = new TreeNode(dtoProducts[i].Modules.Item[j].Description);
                        t_Type.Tag = t_Product.Tag + "/" + Convert.ToString(dtoProducts[i].Modules.Item[j].ModuleId);
                        t_Product.Nodes.Add(t_Type);
                    }
                }
                else
                {
                    TreeNode t_Product = new TreeNode(dtoProducts[i].Description);
                    t_Product.Tag = dtoProducts[i].Code;
                    tv.Nodes.Add(t_Product);
                }
            }
        }

        void tvSerialisationList_AfterSelect(object sender, TreeViewEventArgs ev)
        {
            try
            {
                string err = "";
                ctlSerialisationEditBase serEdit = null;

                // Removes and disposes the previous editor and detaches its save handler before a
                // new one is built, so only the current editor can save.
                if (SerialisationOptionsPanel.Controls.Count > 0)
                {
                    serEdit = (ctlSerialisationEditBase)SerialisationOptionsPanel.Controls[0];
                    serEdit.serialisationDetailsSave -= new SerialisationDetailsHandler(serEdit_serialisationDetailsSave);
                    SerialisationOptionsPanel.Controls.Remove(serEdit);
                    serEdit.Dispose();
                }

                string path = this.tvSerialisationList.SelectedNode.FullPath;
                // Depth of the selected node: FullPath of a product is just its text (1 part),
                // while a module is "Product" + separator + "Module" (2 parts).
                int len = path.Split(this.tvSerialisationList.PathSeparator.ToCharArray()).Length;


                string moduleCode = "";
                short moduleId = 0;
                if (len == 0)
                {
                    return;
                }
                // A product with modules doesn't get its own editor; selecting its first child
                // raises AfterSelect again, which loads that module instead.
                if (len == 1 && tvSerialisationList.SelectedNode.Nodes.Count > 0)
                {
                    tvSerialisationList.SelectedNode = tvSerialisationList.SelectedNode.FirstNode;
                    return;
                }
                // A leaf product has no "/" in its tag, so element 0 is the whole Code and module
                // 1 is assumed.
                if (len == 1)
                {
                    char[] charSeparators = new char[] { '/' };
                    moduleCode = tvSerialisationList.SelectedNode.Tag.ToString().Split(charSeparators)[0];
                    moduleId = 1;
                }
                else
                {
                    char[] charSeparators = new char[] { '/' };
                    moduleCode = tvSerialisationList.SelectedNode.Tag.ToString().Split(charSeparators)[0];
                    // For a module tag such as "ABC/3" this gives moduleCode "ABC" and moduleId 3;
                    // a part that doesn't fit in a short throws and is caught below.
                    moduleId = Convert.ToInt16(tvSerialisationList.SelectedNode.Tag.ToString().Split(charSeparators)[1]);
                }


                Engine.csDtoProductModuleItem dtoModule = oSerialisation.getProductModule(moduleCode, moduleId, ref err);
                Engine.csDtoProductItem dtoProduct = oSerialisation.getProduct(moduleCode, ref err);
                // Both lookups write into the same err, which is tested once after both calls; a
                // non-empty value leaves the panel empty.
                if (err != "")
                {
                    return;
                }
                // Products whose Code is exactly "Vision" get the Vision editor. Every other Code
                // gets the Fenteno editor.
                if (moduleCode == "Vision")
                {
                    serEdit = new ctlSerialisationEditVision(false);
                }
                else
                {
                    serEdit = new ctlSerialisationEditFenteno(oMain.oCulture, false);
                }
                // Without branding bytes the editor is set up with no image; otherwise the byte
                // array is decoded into an Image for the editor.
                if (dtoProduct.Branding.IconLarge == null)
                {
                    serEdit.setData(dtoModule, this.oMain.oCulture);    
                }
                else
                {
                    serEdit.setData(dtoModule, Image.FromStream(new System.IO.MemoryStream(dtoProduct.Branding.IconLarge)), this.oMain.oCulture);
                }
                // The handler is attached before the editor goes into the panel and is detached
                // when the next selection removes it.
                serEdit.serialisationDetailsSave += new SerialisationDetailsHandler(serEdit_serialisationDetailsSave);
                SerialisationOptionsPanel.Controls.Add(serEdit);
            }
            catch (Exception)
            {
                return;
            }
        }

        void tvSerialisationList_MouseDown(object sender, MouseEventArgs e)
        {
        }


        void cmdClose_Click(object sender, System.EventArgs e)
        {
            Close();
            // Dispose after Close also runs the handler removals in Dispose.
            this.Dispose();
        }

        /// <summary>
        /// Opens the user allocation dialog preselected on the selected product's code: a top-level
        /// node supplies its own tag, and a module node supplies its parent's tag, because a
        /// module's own tag also carries "/ModuleId".
        /// </summary>
        private void mnuSerialisationAllocation_Click(object sender, EventArgs e)
        {
            string modCode = "";
            // Without a selected node the menu action does nothing.
            if (this.tvSerialisationList.SelectedNode == null)
            {
                return;
            }
            string path = this.tvSerialisationList.SelectedNode.FullPath;
            int len = path.Split(this.tvSerialisationList.PathSeparator.ToCharArray()).Length;


            if (len == 0)
            {
                modCode = "";
            }
            if (len == 1)
            {
                modCode = (string)tvSerialisationList.SelectedNode.Tag;
            }
            else
            {
                modCode = (string)tvSerialisationList.SelectedNode.Parent.Tag;
            }
            
            string err = "";
            // The returned form is shown modally, so this form waits until the allocation dialog
            // closes.
            frmUserAllocation frm = oMain.getUserAllocationForm(ref err);
            frm.setInitialSelection(modCode);
            frm.ShowDialog();
        }

        private void mnuSerialisationLoad_Click(object sender, EventArgs e)
        {
            string err = "";
            // Any error text from the read is left in the local err and not shown here.
            this.oSerialisation.readSerialisationFromDisk(false, ref err);
        }

        private void mnuSerialisationSave_Click(object sender, EventArgs e)
        {
            string err = "";
            // Any error text from the write is left in the local err and not shown here.
            this.oSerialisation.writeSerialisationToDisk(ref err);
        }

        private void mnuSerialisationClear_Click(object sender, EventArgs e)
        {
            // Asks for a translated Yes/No confirmation first; choosing No changes nothing.
            if (MessageBox.Show(this.oMain.oCulture.TransMes("@CLEAR_ALL%?", "@SERIAL_DETAILS", "", "", ""), this.oMain.oCulture.TransMesPlus("@CLEAR_ALL"), MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // After clearing, the Setup object logs in again; this handler does not rebuild
                // the tree or replace the editor.
                this.oSerialisation.serialisationClearAll(true);
                this.oMain.reLogin();
            }
        }

        /// <summary>
        /// Raised by the current editor; its data is read back with getData and stored through
        /// saveModuleSerialisation, with any error text kept only in retVal.
        /// </summary>
        void serEdit_serialisationDetailsSave(object sender)
        {
            string retVal = "";
            Engine.csDtoProductModuleItem dtoModule = ((ctlSerialisationEditBase)sender).getData();
            this.oSerialisation.saveModuleSerialisation(dtoModule, ref retVal);
        }
	}
}
