namespace Torvodex.Reporting.Forms
{
    partial class OpenSaveAsDialog
    {
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.ToolStrip vToolStrip;
        private System.Windows.Forms.ToolStripButton btnGlobal;
        private System.Windows.Forms.ToolStripButton btnLocal;
        private System.Windows.Forms.ToolStripButton btnTemplates;
        private System.Windows.Forms.ToolStripButton btnMyDocs;
        private System.Windows.Forms.ToolStripButton btnMyComp;
        private System.Windows.Forms.ToolStripButton btnMyNet;
        private Torvodex.ListControls.ListViewTree lvbTreeLocations;
        private Torvodex.ListControls.ListDocTree ldbLocations;
        private System.Windows.Forms.TextBox tbLocationPath;
        private System.Windows.Forms.ToolStrip tsNavigation;
        private System.Windows.Forms.ToolStripSplitButton ddbtnBack;
        private System.Windows.Forms.ToolStripButton btnLevelUp;
        private System.Windows.Forms.ToolStripButton btnRefresh;
        private System.Windows.Forms.ToolStripButton btnDelete;
        private System.Windows.Forms.ToolStripButton btnNewFolder;
        private System.Windows.Forms.ToolStripDropDownButton ddbtnView;
        private System.Windows.Forms.ToolStripMenuItem ddbtnViewLargeIcons;
        private System.Windows.Forms.ToolStripMenuItem ddbtnViewDetails;
        private System.Windows.Forms.ToolStripMenuItem ddbtnViewSmallIcons;
        private System.Windows.Forms.ToolStripMenuItem ddbtnViewList;
        private System.Windows.Forms.ToolStripMenuItem ddbtnViewTile;
        private System.Windows.Forms.ComboBox cbTreeLocations;
        private System.Windows.Forms.TextBox cbTreeLocationsTextBox;
        private System.Windows.Forms.PictureBox pbIcon;
        private System.Windows.Forms.ListView lvReports;
        private System.Windows.Forms.ColumnHeader chName;
        private System.Windows.Forms.ColumnHeader chType;
        private System.Windows.Forms.ColumnHeader chDescription;
        private System.Windows.Forms.ColumnHeader chPath;
        private System.Windows.Forms.ComboBox cbName;
        private System.Windows.Forms.ComboBox cbType;
        private System.Windows.Forms.TextBox tbDescription;
        private System.Windows.Forms.CheckBox checkDefault;
        private System.Windows.Forms.Button btnOpenSave;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ErrorProvider epReport;
        private System.Windows.Forms.ErrorProvider epOpen;
        private System.Windows.Forms.ContextMenuStrip mainContextMenu;
        private System.Windows.Forms.ToolStripMenuItem cmiBack;
        private System.Windows.Forms.ToolStripMenuItem cmiRefresh;
        private System.Windows.Forms.ToolStripMenuItem cmiNewFolder;
        private System.Windows.Forms.ToolStripMenuItem cmiDelete;
        private System.Windows.Forms.ToolStripMenuItem cmiFullPathCopy;
        private System.Windows.Forms.ToolStripMenuItem cmiView;
        private System.Windows.Forms.ToolStripMenuItem cmiLargeIcons;
        private System.Windows.Forms.ToolStripMenuItem cmiDetails;
        private System.Windows.Forms.ToolStripMenuItem cmiSmallIcons;
        private System.Windows.Forms.ToolStripMenuItem cmiList;
        private System.Windows.Forms.ToolStripMenuItem cmiTile;
        private System.Windows.Forms.ToolStripMenuItem cmiAppearance;
        private System.Windows.Forms.ToolStripMenuItem cmiAppearSmall;
        private System.Windows.Forms.ToolStripMenuItem cmiAppearLarge;
        private System.Windows.Forms.ToolStripMenuItem cmiAppearTree;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.vToolStrip = new System.Windows.Forms.ToolStrip();
            this.btnGlobal = new System.Windows.Forms.ToolStripButton();
            this.btnLocal = new System.Windows.Forms.ToolStripButton();
            this.btnTemplates = new System.Windows.Forms.ToolStripButton();
            this.btnMyDocs = new System.Windows.Forms.ToolStripButton();
            this.btnMyComp = new System.Windows.Forms.ToolStripButton();
            this.btnMyNet = new System.Windows.Forms.ToolStripButton();
            this.lvbTreeLocations = new Torvodex.ListControls.ListViewTree();
            this.tbLocationPath = new System.Windows.Forms.TextBox();
            this.tsNavigation = new System.Windows.Forms.ToolStrip();
            this.ddbtnBack = new System.Windows.Forms.ToolStripSplitButton();
            this.btnLevelUp = new System.Windows.Forms.ToolStripButton();
            this.btnRefresh = new System.Windows.Forms.ToolStripButton();
            this.btnDelete = new System.Windows.Forms.ToolStripButton();
            this.btnNewFolder = new System.Windows.Forms.ToolStripButton();
            this.ddbtnView = new System.Windows.Forms.ToolStripDropDownButton();
            this.ddbtnViewLargeIcons = new System.Windows.Forms.ToolStripMenuItem();
            this.ddbtnViewDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.ddbtnViewSmallIcons = new System.Windows.Forms.ToolStripMenuItem();
            this.ddbtnViewList = new System.Windows.Forms.ToolStripMenuItem();
            this.ddbtnViewTile = new System.Windows.Forms.ToolStripMenuItem();
            this.cbTreeLocations = new System.Windows.Forms.ComboBox();
            this.cbTreeLocationsTextBox = new System.Windows.Forms.TextBox();
            this.pbIcon = new System.Windows.Forms.PictureBox();
            this.lvReports = new System.Windows.Forms.ListView();
            this.chName = new System.Windows.Forms.ColumnHeader();
            this.chType = new System.Windows.Forms.ColumnHeader();
            this.chDescription = new System.Windows.Forms.ColumnHeader();
            this.chPath = new System.Windows.Forms.ColumnHeader();
            this.cbName = new System.Windows.Forms.ComboBox();
            this.cbType = new System.Windows.Forms.ComboBox();
            this.tbDescription = new System.Windows.Forms.TextBox();
            this.checkDefault = new System.Windows.Forms.CheckBox();
            this.btnOpenSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.epReport = new System.Windows.Forms.ErrorProvider(this.components);
            this.epOpen = new System.Windows.Forms.ErrorProvider(this.components);
            this.mainContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.cmiBack = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiNewFolder = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiFullPathCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiView = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiLargeIcons = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiSmallIcons = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiList = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiTile = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiAppearance = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiAppearSmall = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiAppearLarge = new System.Windows.Forms.ToolStripMenuItem();
            this.cmiAppearTree = new System.Windows.Forms.ToolStripMenuItem();
            this.SuspendLayout();
            // location buttons
            this.vToolStrip.Dock = System.Windows.Forms.DockStyle.Fill;
            this.vToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
            this.vToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.vToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.btnGlobal, this.btnLocal, this.btnTemplates, this.btnMyDocs, this.btnMyComp, this.btnMyNet });
            this.btnMyDocs.Text = "Documents";
            this.btnMyComp.Text = "Computer";
            this.btnMyNet.Text = "Network";
            this.lvbTreeLocations.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbLocationPath.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbLocationPath.ReadOnly = true;
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Panel1.Controls.Add(this.lvbTreeLocations);
            this.splitContainer1.Panel1.Controls.Add(this.tbLocationPath);
            this.splitContainer1.Panel1.Controls.Add(this.vToolStrip);
            // navigation bar
            this.ddbtnView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.ddbtnViewLargeIcons, this.ddbtnViewDetails, this.ddbtnViewSmallIcons, this.ddbtnViewList, this.ddbtnViewTile });
            this.ddbtnViewLargeIcons.Text = "Large icons";
            this.ddbtnViewDetails.Text = "Details";
            this.ddbtnViewSmallIcons.Text = "Small icons";
            this.ddbtnViewList.Text = "List";
            this.ddbtnViewTile.Text = "Tiles";
            this.tsNavigation.Dock = System.Windows.Forms.DockStyle.Top;
            this.tsNavigation.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsNavigation.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.ddbtnBack, this.btnLevelUp, this.btnRefresh, this.btnDelete, this.btnNewFolder, this.ddbtnView });
            this.cbTreeLocations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbTreeLocations.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbTreeLocationsTextBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.pbIcon.Size = new System.Drawing.Size(16, 16);
            // report list
            this.lvReports.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this.chName, this.chType, this.chDescription, this.chPath });
            this.lvReports.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvReports.HideSelection = false;
            this.lvReports.LabelEdit = true;
            this.lvReports.MultiSelect = false;
            this.lvReports.ContextMenuStrip = this.mainContextMenu;
            this.splitContainer1.Panel2.Controls.Add(this.lvReports);
            this.splitContainer1.Panel2.Controls.Add(this.cbTreeLocationsTextBox);
            this.splitContainer1.Panel2.Controls.Add(this.cbTreeLocations);
            this.splitContainer1.Panel2.Controls.Add(this.tsNavigation);
            // name, type, description and buttons
            System.Windows.Forms.Panel bottom = new System.Windows.Forms.Panel();
            bottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            bottom.Height = 110;
            this.cbName.SetBounds(10, 8, 380, 21);
            this.cbType.SetBounds(10, 36, 380, 21);
            this.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.tbDescription.SetBounds(10, 64, 380, 21);
            this.checkDefault.SetBounds(10, 88, 380, 20);
            this.btnOpenSave.SetBounds(400, 8, 80, 23);
            this.btnCancel.SetBounds(400, 36, 80, 23);
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            bottom.Controls.AddRange(new System.Windows.Forms.Control[] { this.cbName, this.cbType, this.tbDescription, this.checkDefault, this.btnOpenSave, this.btnCancel, this.pbIcon });
            // context menu
            this.cmiView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.cmiLargeIcons, this.cmiDetails, this.cmiSmallIcons, this.cmiList, this.cmiTile });
            this.cmiAppearance.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.cmiAppearSmall, this.cmiAppearLarge, this.cmiAppearTree });
            this.cmiAppearSmall.Text = "Small icons";
            this.cmiAppearLarge.Text = "Large icons";
            this.cmiAppearTree.Text = "Tree";
            this.cmiBack.Text = "Back";
            this.cmiRefresh.Text = "Refresh";
            this.cmiNewFolder.Text = "New folder";
            this.cmiDelete.Text = "Delete";
            this.cmiFullPathCopy.Text = "Copy full path";
            this.cmiView.Text = "View";
            this.cmiAppearance.Text = "Appearance";
            this.mainContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.cmiBack, this.cmiRefresh, this.cmiNewFolder, this.cmiDelete, this.cmiFullPathCopy, this.cmiView, this.cmiAppearance });
            this.cmiFullPathCopy.Click += new System.EventHandler(this.cmiFullPathCopy_Click);
            // form
            this.ClientSize = new System.Drawing.Size(640, 460);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(bottom);
            this.AcceptButton = this.btnOpenSave;
            this.CancelButton = this.btnCancel;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Name = "OpenSaveAsDialog";
            this.ResumeLayout(false);
        }
    }
}
