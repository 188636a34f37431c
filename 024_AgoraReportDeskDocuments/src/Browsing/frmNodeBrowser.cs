/*
 * A modal picker that shows a tree of report nodes, loaded lazily, and returns the id of the node
 * the user chooses. The constructor places one root: either a system root or a node built from the
 * given id. Expandable nodes get a single "..." placeholder child. When such a node is first
 * expanded, tvNodes_BeforeExpand swaps the placeholder for the real children. It keeps Location
 * nodes plus nodes whose category is in the allowed list. Every real tree node carries its node id
 * as an int in Tag, which both expansion and OK cast back.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.Documents.Browsing
{
    /// <summary>
    /// A form that browses the tree of nodes for matches to a given type(s)
    /// </summary>
    internal class frmNodeBrowser : Form
    {
        #region Private Variables
        /// <summary>
        /// Stays 0 unless OK is pressed with a real node selected, so a cancelled dialog reports 0.
        /// </summary>
        private int _selectedNodeID = 0;
        private TreeNode _root;
        private ReportDeskUser _user;
        /// <summary>
        /// Searched linearly for each non-Location child during expansion, so it must be non-null
        /// by the time such a child is listed.
        /// </summary>
        private int[] _categorys;

        /// <summary>
        /// Owns imageList1, so the Dispose override releases the cached icons through it.
        /// </summary>
        private IContainer components = null;
        private TreeView tvNodes;
        private Button cmdCancel;
        private Button cmdOK;
        private ImageList imageList1;

        #endregion
        #region Public Properties

        /// <summary>
        /// The node id of the node selected
        /// </summary>
        public int SelectedNodeID
        {
            get { return _selectedNodeID; }
        }

        #endregion
        #region Constructor

        /// <summary>
        /// Constructor of the node broswer
        /// </summary>
        /// <param name="title">The title of the treeview</param>
        /// <param name="categorys">A list of node categorys that are browsable, everything that is not one of these catergory is displayed as a folder type node(s)</param>
        /// <param name="rootNodeID">The root node id to start browsing from (0=system)</param>
        /// <param name="user">The user launching the browser</param>
        public frmNodeBrowser(string title, int[] categorys, int rootNodeID, ReportDeskUser user)
        {
            InitializeComponent();

            Text = title;
            _user = user;
            _categorys = categorys;

            if (rootNodeID == 0)
            {
                // The system root (id 0) is not fetched from data, so it gets the built-in
                // "Vision" image and an unconditional placeholder child.
                _root = new TreeNode(ReportDeskCommon.ReportDeskTitle);
                _root.Tag = 0;
                _root.StateImageKey = "Vision";
                _root.SelectedImageKey = "Vision";
                _root.ImageKey = "Vision";
                _root.Nodes.Add("...");
            }
            else
                _root = BuildNode(ReportDeskData.GetNode(rootNodeID, -1, user, ReportDeskSecurity.SecurityModes.Read));
            
            tvNodes.Nodes.Add(_root);
            _root.Expand();
        }
        #endregion

        private TreeNode BuildNode(ReportDeskNode node)
        {
            TreeNode tv = new TreeNode(node.Title);

            ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(node.Category);
            string iconkey = doc.GetIconStoreKey(node, _user);

            // Icons are cached once per store key, so nodes sharing a key reuse one image list
            // entry.
            if (!imageList1.Images.ContainsKey(iconkey))
                imageList1.Images.Add(iconkey, doc.GetIcon(node, _user));

            tv.SelectedImageKey = iconkey;
            tv.StateImageKey = iconkey;
            tv.ImageKey = iconkey;
            // The placeholder children added with Nodes.Add("...") have a null Tag, which is how
            // expansion and OK tell them apart from real nodes.
            tv.Tag = node.NodeID;

            //if this is the root node, or we have the right type of node, with children then add a dummy child to stop the recursion
            if (node.Category == (int)ReportDeskCategory.Location || node.NodeID == 0)
            {
                if (ReportDeskData.NodeHasChildren(node.NodeID, _user))
                {
                    tv.Nodes.Add("...");
                }
            }
            return tv;
        }
        private void cmdCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
            this.Dispose();
        }
        private void cmdOK_Click(object sender, EventArgs e)
        {
            if (tvNodes.SelectedNode == null) return;
            // Rejects a selected placeholder node, whose Tag is null.
            if (tvNodes.SelectedNode.Tag == null) return;

            _selectedNodeID = (int)tvNodes.SelectedNode.Tag;
            DialogResult = DialogResult.OK;
            Close();
            this.Dispose();
        }
        private void tvNodes_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            //if there is anything other than our dummy then we already have children
            if (e.Node.Nodes.Count != 1) return;
            // One child with a non-null Tag is a real node, so a node that holds exactly one real
            // child is not reloaded.
            if (e.Node.Nodes[0].Tag != null) return;

            //clear the dummy child and get the actual children
            e.Node.Nodes.Clear();

            List<ReportDeskNode> nodes = ReportDeskData.GetChildNodes((int)e.Node.Tag, _user, ReportDeskSecurity.SecurityModes.Read);
            int i;
            // Locations are added in a first pass, so folders list above matching items regardless
            // of their order in the data.
            for (i = 0; i < nodes.Count; i++)
            {
                if (nodes[i].Category == (int)ReportDeskCategory.Location)
                    e.Node.Nodes.Add(BuildNode(nodes[i]));
            }

            bool add = false;
            for (int j = 0; j < nodes.Count; j++)
            {
                add = false;

                if (nodes[j].Category != (int)ReportDeskCategory.Location)
                {
                    // For example, with allowed categories {5, 7}, a child of category 7 is added
                    // and a child of category 3 is dropped.
                    for (int k = 0; k < _categorys.Length; k++)
                    {
                        if (nodes[j].Category == _categorys[k])
                        {
                            add = true;
                            break;
                        }
                    }
                }
                //children that are not locations (folders) but are not the categorys we want we not make the tree
                if (add)
                    e.Node.Nodes.Add(BuildNode(nodes[j]));
            }
        }

        #region Windows Form Designer generated code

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
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmNodeBrowser));
            this.tvNodes = new TreeView();
            this.cmdCancel = new Button();
            this.cmdOK = new Button();
            this.imageList1 = new ImageList(this.components);
            this.SuspendLayout();
            // 
            // tvNodes
            // 
            this.tvNodes.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.tvNodes.ImageIndex = 0;
            this.tvNodes.ImageList = this.imageList1;
            this.tvNodes.Location = new Point(12, 12);
            this.tvNodes.Name = "tvNodes";
            this.tvNodes.SelectedImageIndex = 0;
            this.tvNodes.Size = new Size(268, 213);
            this.tvNodes.TabIndex = 0;
            this.tvNodes.BeforeExpand += new TreeViewCancelEventHandler(this.tvNodes_BeforeExpand);
            // 
            // cmdCancel
            // 
            this.cmdCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.cmdCancel.DialogResult = DialogResult.Cancel;
            this.cmdCancel.Location = new Point(189, 231);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new Size(91, 23);
            this.cmdCancel.TabIndex = 1;
            this.cmdCancel.Text = "Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.cmdCancel.Click += new EventHandler(this.cmdCancel_Click);
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.cmdOK.Location = new Point(92, 231);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new Size(91, 23);
            this.cmdOK.TabIndex = 2;
            this.cmdOK.Text = "OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new EventHandler(this.cmdOK_Click);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = (ImageListStreamer)resources.GetObject("imageList1.ImageStream");
            this.imageList1.TransparentColor = Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "Vision");
            // 
            // frmNodeBrowser
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.cmdCancel;
            this.ClientSize = new Size(292, 266);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.tvNodes);
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.Name = "frmNodeBrowser";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "frmNodeBrowser";
            this.ResumeLayout(false);
        }

        #endregion
    }
}
