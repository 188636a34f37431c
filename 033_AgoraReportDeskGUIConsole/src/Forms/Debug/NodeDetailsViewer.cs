/*
 * Shows one report node in a tabbed debug window: its own properties on the Details tab, its
 * attributes on the Attributes tab and its child nodes on the Children tab. The constructor takes
 * the node and user, fills all three lists, then wires the selection and double-click handlers. A
 * selected value can be opened as a blob or as another node, each in a nested modal viewer that
 * receives the same user. The row order written by buildDetailView is the index scheme that
 * SupportsChange, SupportsBlobView, SupportsNodeView and cmdChangeNodeValue_Click all rely on, so
 * adding or reordering rows means updating all four.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.Forms.Debug
{
	public sealed class NodeDetailsViewer : System.Windows.Forms.Form
	{
		/// <summary>
		/// Copy of the node's Category, passed to GetBlob when a blob is opened from the Details
		/// tab.
		/// </summary>
		private int _category;
		/// <summary>
		/// Passed to every data call and to every nested viewer opened from this form.
		/// </summary>
		private ReportDeskUser _user;
		private System.Windows.Forms.Button cmdClose;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ListView lvDetails;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.TabPage tabPage3;
		private System.Windows.Forms.Button cmdViewAsBlob;
		private System.Windows.Forms.Button cmdViewNode;
		private System.Windows.Forms.TabPage tabPage4;
		private System.Windows.Forms.ListView lvChildren;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		private System.Windows.Forms.ColumnHeader columnHeader5;
		private System.Windows.Forms.ColumnHeader columnHeader6;
		private System.Windows.Forms.Button cmdViewChildNode;
		private System.Windows.Forms.Button cmdChangeNodeValue;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components;
		private System.Windows.Forms.ListView lvAttributes;
		private System.Windows.Forms.ColumnHeader columnHeader7;
		private System.Windows.Forms.ColumnHeader columnHeader8;
		private System.Windows.Forms.ColumnHeader columnHeader9;
		private System.Windows.Forms.ColumnHeader columnHeader10;
		private System.Windows.Forms.ColumnHeader columnHeader11;
		private System.Windows.Forms.Button cmdViewAttAsNode;
		private System.Windows.Forms.Button cmdViewAttAsBlob;
		/// <summary>
		/// The node on display; cmdChangeNodeValue_Click edits this object in place before saving
		/// it.
		/// </summary>
		private ReportDeskNode _node;

		/// <summary>
		/// Default constructor
		/// Creates an instance of the formClass
		/// </summary>
		public NodeDetailsViewer()
		{}

		/// <summary>
		/// Constructor
		/// Creates an instance of the formClass
		/// </summary>
		/// <param name="node">Node to view</param>
		/// <param name="user">Valid User Object</param>
		public NodeDetailsViewer(ReportDeskNode node, ReportDeskUser user)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Both fields must be set before the build methods run, since each of them reads _node
			// and _user.
			this._node = node;
			this._user = user;

			this.buildDetailView();
			this.buildChildrenList();
			this.buildAttibuteList();

			this._category = node.Category;

			// The Details buttons stay disabled until lvDetails_SelectedIndexChanged sees exactly
			// one row selected.
			this.cmdViewAsBlob.Enabled = false;
			this.cmdViewNode.Enabled = false;

			lvDetails.SelectedIndexChanged += new EventHandler(lvDetails_SelectedIndexChanged);
			lvChildren.DoubleClick +=new EventHandler(lvChildren_DoubleClick);
			this.MouseDown +=new MouseEventHandler(NodeDetailsViewer_MouseDown);
			lvAttributes.SelectedIndexChanged +=new EventHandler(lvAttributes_SelectedIndexChanged);
		}

		/// <summary>
		/// Any exception from fetching or adding attributes is swallowed, so the list can end up
		/// empty or partly filled with no message. The Tag of each row holds the attribute type,
		/// which lvAttributes_SelectedIndexChanged casts back to enable the view buttons.
		/// </summary>
		private void buildAttibuteList()
		{
			lvAttributes.Items.Clear();

			try
			{
				System.Collections.Generic.List<ReportDeskAttribute> attrs = ReportDeskData.GetAttributes(this._node, this._user);

				ListViewItem item = null;
				for(int x = 0; x < attrs.Count; x++)
				{
					item = new ListViewItem(attrs[x].AttrID + "");
					item.SubItems.Add(attrs[x].Code);
					item.SubItems.Add(attrs[x].Description);
					item.SubItems.Add(attrs[x].Other);
					// Column 4 (Value) is the text that cmdViewAttAsBlob_Click and
					// cmdViewAttAsNode_Click parse as an ID.
					item.SubItems.Add(attrs[x].Value + "");
					item.Tag = attrs[x].AttributeType;

					lvAttributes.Items.Add(item);
				}
			}
			catch(Exception){}
		}

		/// <summary>
		/// Children are fetched in System security mode, and errors are swallowed silently, as in
		/// buildAttibuteList.
		/// </summary>
		private void buildChildrenList()
		{
			lvChildren.Items.Clear();

			try
			{
				System.Collections.Generic.List<ReportDeskNode> _nodes = ReportDeskData.GetChildNodes(this._node.NodeID, this._user, ReportDeskSecurity.SecurityModes.System);
				ListViewItem item = null;
				
				for(int x = 0; x < _nodes.Count; x++)
				{
					item = new ListViewItem(_nodes[x].Category + "");
					// Column 1 holds the node ID, which cmdViewChildNode_Click parses to open the
					// child.
					item.SubItems.Add(_nodes[x].NodeID + "");
					item.SubItems.Add(_nodes[x].Code);
					item.SubItems.Add(_nodes[x].Title);
					lvChildren.Items.Add(item);
				}
			}
			catch(Exception){}
		}

		/// <summary>
		/// Rows are indexed 0 to 15 in this order: Title 0, ID 1, Category 2, Type 3, Sub Type 4,
		/// Parent Node ID 5, Code 6, Comments 7, Link ID 1 8, Link ID 2 9, Locked 10, Mod By 11,
		/// Mod Date 12, Other 13, Other 2 14, Display Order 15.
		/// </summary>
		private void buildDetailView()
		{
			try
			{
				lvDetails.Items.Clear();

				// The empty-string prefix turns null and numeric values into text without
				// throwing.
				addDetails("Title", "" + this._node.Title);
				addDetails("ID", "" + this._node.NodeID);
				addDetails("Category", "" + this._node.Category);
				addDetails("Type", "" + this._node.NodeType);
				addDetails("Sub Type", "" + this._node.NodeSubType);
				addDetails("Parent Node ID", "" + this._node.ParentID); 
				addDetails("Code", "" + this._node.Code);
				addDetails("Comments", "" + this._node.Comments);
				addDetails("Link ID 1", "" + this._node.Link1ID);
				addDetails("Link ID 2", "" + this._node.Link2ID);
				addDetails("Locked", "" + this._node.Locked);
				addDetails("Mod By", "" + this._node.ModifiedBy);
				addDetails("Mod Date", this._node.ModifiedDate.ToShortDateString() + " " + this._node.ModifiedDate.ToLongTimeString());
				addDetails("Other", "" + this._node.Other);
				addDetails("Other 2", "" + this._node.Other2);
				addDetails("Display Order", "" + this._node.DisplayOrder);
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message,ReportDeskCommon.ReportDeskTitle,MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		
		/// <summary>
		/// Row indexes the Change Value button may edit. Each true case here has a matching case in
		/// the switch in cmdChangeNodeValue_Click, and any index outside 0 to 15 is refused.
		/// </summary>
		private bool SupportsChange(int index)
		{
			switch(index)
			{				
				case 1:
				case 2:
				case 3: 
				case 4:
				case 11:
				case 12:
					return false; // These values cannot be changed

				case 0: 
				case 5: 
				case 6: 
				case 7: 
				case 8: 
				case 9: 
				case 10: 
				case 13:
				case 14:
				case 15:
					return true; // these values can be changed

				default:
					return false;
			}
		}
		
		/// <summary>
		/// Only the Link ID 1, Link ID 2, Other and Other 2 rows (8, 9, 13, 14) can be opened as a
		/// blob.
		/// </summary>
		private bool SupportsBlobView(int index)
		{
			switch(index)
			{				
				case 0: 
				case 1: 
				case 2: 
				case 3: 
				case 4: 
				case 5: 
				case 6: 
				case 7: 
				case 10:
				case 11:
				case 12:
					return false; // not supported

				case 8: 
				case 9: 
				case 13:
				case 14:
					return true;

				default:
					return false;
			}
		}
		
		/// <summary>
		/// Parent Node ID (5) is offered as a node in addition to the four rows that can be opened
		/// as a blob.
		/// </summary>
		private bool SupportsNodeView(int index)
		{
			switch(index)
			{				
				case 0: 
				case 1: 
				case 2: 
				case 3: 
				case 4: 
				case 6: 
				case 7: 
				case 10:
				case 11:
				case 12:
					return false; // not supported

				case 5: 
				case 8: 
				case 9: 
				case 13:
				case 14:
					return true;

				default:
					return false;
			}
		}

		/// <summary>
		/// Adds one Property/Value row; its position in lvDetails becomes the index that the
		/// Supports methods test.
		/// </summary>
		private void addDetails(string property, string value)
		{
			try
			{
				ListViewItem item = new ListViewItem();
				item.Text = property;
				item.SubItems.Add(value);
				lvDetails.Items.Add(item);
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The fields are cleared and the list handlers detached before the base class disposes
			// the controls.
			_node = null;
			_user = null;

			lvAttributes.SelectedIndexChanged -= new EventHandler(this.lvAttributes_SelectedIndexChanged);
			this.lvChildren.DoubleClick -= new EventHandler(this.lvChildren_DoubleClick);
			this.lvDetails.SelectedIndexChanged -= new EventHandler(this.lvDetails_SelectedIndexChanged);


			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Generated Form Designer Code

		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NodeDetailsViewer));
			this.cmdClose = new System.Windows.Forms.Button();
			this.lvDetails = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPage1 = new System.Windows.Forms.TabPage();
			this.cmdChangeNodeValue = new System.Windows.Forms.Button();
			this.cmdViewNode = new System.Windows.Forms.Button();
			this.cmdViewAsBlob = new System.Windows.Forms.Button();
			this.tabPage3 = new System.Windows.Forms.TabPage();
			this.cmdViewAttAsBlob = new System.Windows.Forms.Button();
			this.cmdViewAttAsNode = new System.Windows.Forms.Button();
			this.lvAttributes = new System.Windows.Forms.ListView();
			this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
			this.tabPage4 = new System.Windows.Forms.TabPage();
			this.cmdViewChildNode = new System.Windows.Forms.Button();
			this.lvChildren = new System.Windows.Forms.ListView();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
			this.tabControl1.SuspendLayout();
			this.tabPage1.SuspendLayout();
			this.tabPage3.SuspendLayout();
			this.tabPage4.SuspendLayout();
			this.SuspendLayout();
			// 
			// cmdClose
			// 
			this.cmdClose.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
			this.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdClose.Location = new System.Drawing.Point(664, 8);
			this.cmdClose.Name = "cmdClose";
			this.cmdClose.Size = new System.Drawing.Size(104, 24);
			this.cmdClose.TabIndex = 1;
			this.cmdClose.Text = "Close";
			this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
			// 
			// lvDetails
			// 
			this.lvDetails.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.lvDetails.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						 this.columnHeader1,
																						 this.columnHeader2});
			this.lvDetails.FullRowSelect = true;
			this.lvDetails.Location = new System.Drawing.Point(8, 8);
			this.lvDetails.MultiSelect = false;
			this.lvDetails.Name = "lvDetails";
			this.lvDetails.Size = new System.Drawing.Size(520, 376);
			this.lvDetails.TabIndex = 0;
			this.lvDetails.UseCompatibleStateImageBehavior = false;
			this.lvDetails.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader1
			// 
			this.columnHeader1.Text = "Property";
			this.columnHeader1.Width = 94;
			// 
			// columnHeader2
			// 
			this.columnHeader2.Text = "Value";
			this.columnHeader2.Width = 202;
			// 
			// tabControl1
			// 
			this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.tabControl1.Controls.Add(this.tabPage1);
			this.tabControl1.Controls.Add(this.tabPage3);
			this.tabControl1.Controls.Add(this.tabPage4);
			this.tabControl1.Location = new System.Drawing.Point(8, 8);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(648, 416);
			this.tabControl1.TabIndex = 0;
			// 
			// tabPage1
			// 
			this.tabPage1.Controls.Add(this.cmdChangeNodeValue);
			this.tabPage1.Controls.Add(this.cmdViewNode);
			this.tabPage1.Controls.Add(this.cmdViewAsBlob);
			this.tabPage1.Controls.Add(this.lvDetails);
			this.tabPage1.Location = new System.Drawing.Point(4, 22);
			this.tabPage1.Name = "tabPage1";
			this.tabPage1.Size = new System.Drawing.Size(640, 390);
			this.tabPage1.TabIndex = 0;
			this.tabPage1.Text = "Details";
			// 
			// cmdChangeNodeValue
			// 
			this.cmdChangeNodeValue.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdChangeNodeValue.Enabled = false;
			this.cmdChangeNodeValue.Location = new System.Drawing.Point(536, 72);
			this.cmdChangeNodeValue.Name = "cmdChangeNodeValue";
			this.cmdChangeNodeValue.Size = new System.Drawing.Size(96, 24);
			this.cmdChangeNodeValue.TabIndex = 3;
			this.cmdChangeNodeValue.Text = "Change Value";
			this.cmdChangeNodeValue.Visible = false;
			this.cmdChangeNodeValue.Click += new System.EventHandler(this.cmdChangeNodeValue_Click);
			// 
			// cmdViewNode
			// 
			this.cmdViewNode.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdViewNode.Location = new System.Drawing.Point(536, 40);
			this.cmdViewNode.Name = "cmdViewNode";
			this.cmdViewNode.Size = new System.Drawing.Size(96, 24);
			this.cmdViewNode.TabIndex = 2;
			this.cmdViewNode.Text = "View Node";
			this.cmdViewNode.Click += new System.EventHandler(this.cmdViewNode_Click);
			// 
			// cmdViewAsBlob
			// 
			this.cmdViewAsBlob.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdViewAsBlob.Location = new System.Drawing.Point(536, 8);
			this.cmdViewAsBlob.Name = "cmdViewAsBlob";
			this.cmdViewAsBlob.Size = new System.Drawing.Size(96, 24);
			this.cmdViewAsBlob.TabIndex = 1;
			this.cmdViewAsBlob.Text = "View Blob";
			this.cmdViewAsBlob.Click += new System.EventHandler(this.cmdViewAsBlob_Click);
			// 
			// tabPage3
			// 
			this.tabPage3.Controls.Add(this.cmdViewAttAsBlob);
			this.tabPage3.Controls.Add(this.cmdViewAttAsNode);
			this.tabPage3.Controls.Add(this.lvAttributes);
			this.tabPage3.Location = new System.Drawing.Point(4, 22);
			this.tabPage3.Name = "tabPage3";
			this.tabPage3.Size = new System.Drawing.Size(640, 390);
			this.tabPage3.TabIndex = 2;
			this.tabPage3.Text = "Attributes";
			// 
			// cmdViewAttAsBlob
			// 
			this.cmdViewAttAsBlob.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdViewAttAsBlob.Location = new System.Drawing.Point(536, 40);
			this.cmdViewAttAsBlob.Name = "cmdViewAttAsBlob";
			this.cmdViewAttAsBlob.Size = new System.Drawing.Size(96, 24);
			this.cmdViewAttAsBlob.TabIndex = 2;
			this.cmdViewAttAsBlob.Text = "View Blob";
			this.cmdViewAttAsBlob.Click += new System.EventHandler(this.cmdViewAttAsBlob_Click);
			// 
			// cmdViewAttAsNode
			// 
			this.cmdViewAttAsNode.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdViewAttAsNode.Location = new System.Drawing.Point(536, 8);
			this.cmdViewAttAsNode.Name = "cmdViewAttAsNode";
			this.cmdViewAttAsNode.Size = new System.Drawing.Size(96, 24);
			this.cmdViewAttAsNode.TabIndex = 1;
			this.cmdViewAttAsNode.Text = "View Node";
			this.cmdViewAttAsNode.Click += new System.EventHandler(this.cmdViewAttAsNode_Click);
			// 
			// lvAttributes
			// 
			this.lvAttributes.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.lvAttributes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																							this.columnHeader7,
																							this.columnHeader8,
																							this.columnHeader9,
																							this.columnHeader10,
																							this.columnHeader11});
			this.lvAttributes.FullRowSelect = true;
			this.lvAttributes.Location = new System.Drawing.Point(8, 8);
			this.lvAttributes.MultiSelect = false;
			this.lvAttributes.Name = "lvAttributes";
			this.lvAttributes.Size = new System.Drawing.Size(520, 376);
			this.lvAttributes.TabIndex = 0;
			this.lvAttributes.UseCompatibleStateImageBehavior = false;
			this.lvAttributes.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader7
			// 
			this.columnHeader7.Text = "Att ID";
			this.columnHeader7.Width = 48;
			// 
			// columnHeader8
			// 
			this.columnHeader8.Text = "Code";
			this.columnHeader8.Width = 73;
			// 
			// columnHeader9
			// 
			this.columnHeader9.Text = "Description";
			this.columnHeader9.Width = 121;
			// 
			// columnHeader10
			// 
			this.columnHeader10.Text = "Other";
			this.columnHeader10.Width = 72;
			// 
			// columnHeader11
			// 
			this.columnHeader11.Text = "Value";
			this.columnHeader11.Width = 202;
			// 
			// tabPage4
			// 
			this.tabPage4.Controls.Add(this.cmdViewChildNode);
			this.tabPage4.Controls.Add(this.lvChildren);
			this.tabPage4.Location = new System.Drawing.Point(4, 22);
			this.tabPage4.Name = "tabPage4";
			this.tabPage4.Size = new System.Drawing.Size(640, 390);
			this.tabPage4.TabIndex = 3;
			this.tabPage4.Text = "Children";
			// 
			// cmdViewChildNode
			// 
			this.cmdViewChildNode.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdViewChildNode.Location = new System.Drawing.Point(536, 8);
			this.cmdViewChildNode.Name = "cmdViewChildNode";
			this.cmdViewChildNode.Size = new System.Drawing.Size(96, 24);
			this.cmdViewChildNode.TabIndex = 1;
			this.cmdViewChildNode.Text = "View Node";
			this.cmdViewChildNode.Click += new System.EventHandler(this.cmdViewChildNode_Click);
			// 
			// lvChildren
			// 
			this.lvChildren.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.lvChildren.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						  this.columnHeader3,
																						  this.columnHeader4,
																						  this.columnHeader6,
																						  this.columnHeader5});
			this.lvChildren.FullRowSelect = true;
			this.lvChildren.Location = new System.Drawing.Point(8, 8);
			this.lvChildren.MultiSelect = false;
			this.lvChildren.Name = "lvChildren";
			this.lvChildren.Size = new System.Drawing.Size(520, 376);
			this.lvChildren.TabIndex = 0;
			this.lvChildren.UseCompatibleStateImageBehavior = false;
			this.lvChildren.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader3
			// 
			this.columnHeader3.Text = "Category";
			this.columnHeader3.Width = 61;
			// 
			// columnHeader4
			// 
			this.columnHeader4.Text = "Node ID";
			// 
			// columnHeader6
			// 
			this.columnHeader6.Text = "Code";
			this.columnHeader6.Width = 84;
			// 
			// columnHeader5
			// 
			this.columnHeader5.Text = "Title";
			this.columnHeader5.Width = 86;
			// 
			// NodeDetailsViewer
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.cmdClose;
			this.ClientSize = new System.Drawing.Size(776, 430);
			this.Controls.Add(this.tabControl1);
			this.Controls.Add(this.cmdClose);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimumSize = new System.Drawing.Size(400, 296);
			this.Name = "NodeDetailsViewer";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Node Viewer";
			this.tabControl1.ResumeLayout(false);
			this.tabPage1.ResumeLayout(false);
			this.tabPage3.ResumeLayout(false);
			this.tabPage4.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Closes the form and then disposes it. Because this button is the form's CancelButton,
		/// pressing Escape runs the same path.
		/// </summary>
		private void cmdClose_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.Close();
				this.Dispose();
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void cmdViewAsBlob_Click(object sender, System.EventArgs e)
		{
			// Does nothing unless exactly one row is selected.
			if(lvDetails.SelectedItems.Count != 1)
				return;

			try
			{
				// Parses the Value column. For example, the Other row showing "42" gives id 42,
				// while non-numeric text throws and is reported by the catch below.
				int id = int.Parse(lvDetails.SelectedItems[0].SubItems[1].Text);
				
				if(id <= 0)
				{
					MessageBox.Show(this, "Blob ID will never be less than or equal to 0.", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				// Looks up the blob with this node's category, whereas the Attributes tab passes
				// -1 instead.
				frmBlobViewer viewer = new frmBlobViewer(ReportDeskData.GetBlob(id, this._category, this._user), this._user);
				viewer.ShowDialog(this);
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message);
			}
		}

		private void cmdViewNode_Click(object sender, System.EventArgs e)
		{
			if(lvDetails.SelectedItems.Count != 1)
				return;

			try
			{
				int id = int.Parse(lvDetails.SelectedItems[0].SubItems[1].Text);
				
				if(id <= 0)
				{
					MessageBox.Show(this, "Node ID will never be less than or equal to 0.", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				// Opens the referenced node in a new modal viewer of this same form, so the user
				// can keep following links one level at a time.
				NodeDetailsViewer viewer = new NodeDetailsViewer(ReportDeskData.GetNode(id, -1, this._user, ReportDeskSecurity.SecurityModes.System), this._user);
				viewer.ShowDialog(this);
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message);
			}
		}

		/// <summary>
		/// Enables each button only for the rows its Supports method accepts. For example,
		/// selecting row 5 (Parent Node ID) enables View Node and Change Value but leaves View Blob
		/// disabled.
		/// </summary>
		private void lvDetails_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(lvDetails.SelectedItems.Count != 1)
			{
				this.cmdViewAsBlob.Enabled = false;
				this.cmdViewNode.Enabled = false;
				this.cmdChangeNodeValue.Enabled = false;
				return;
			}
			
			this.cmdViewAsBlob.Enabled = this.SupportsBlobView(lvDetails.SelectedItems[0].Index);
			this.cmdViewNode.Enabled = this.SupportsNodeView(lvDetails.SelectedItems[0].Index);
			this.cmdChangeNodeValue.Enabled = this.SupportsChange(lvDetails.SelectedItems[0].Index);
		}

		private void cmdViewChildNode_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(lvChildren.SelectedItems.Count != 1)
					return;

				// Column 1 of a child row is its node ID.
				int id = int.Parse(lvChildren.SelectedItems[0].SubItems[1].Text);
				NodeDetailsViewer viewer = new NodeDetailsViewer(ReportDeskData.GetNode(id, -1, this._user, ReportDeskSecurity.SecurityModes.System), this._user);
				viewer.ShowDialog(this);
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle);
			}
			
		}

		private void lvChildren_DoubleClick(object sender, System.EventArgs e)
		{
			// A double-click on a child behaves like the View Node button; the handler ignores its
			// arguments.
			this.cmdViewChildNode_Click(null, null);
		}

		private void NodeDetailsViewer_MouseDown(object sender, MouseEventArgs e)
		{
			// A right-button double-click with Alt and Control held toggles whether the Change
			// Value button is visible. Its Enabled state still follows SupportsChange.
			if(e.Clicks == 2 && e.Button == System.Windows.Forms.MouseButtons.Right && 
				ReportDeskCommon.IsModifierDown("Alt") && ReportDeskCommon.IsModifierDown("Control"))
				cmdChangeNodeValue.Visible = !cmdChangeNodeValue.Visible;
		}

		private void cmdChangeNodeValue_Click(object sender, System.EventArgs e)
		{
			if(lvDetails.SelectedItems.Count != 1)
				return;

			try
			{
				string response = "";
				try
				{
					// The prompt is prefilled with the current value. If the input box throws, the
					// method returns with nothing changed.
					response = InputBox.Show(this, ReportDeskCommon.ReportDeskTitle,
						"Change " + lvDetails.SelectedItems[0].Text + " Value",
						lvDetails.SelectedItems[0].SubItems[1].Text,
						false, "OK", "Cancel", null
						);
				}
				catch(Exception){return;}

				// Index 5 moves the node to the parent ID typed in rather than assigning a field.
				// Locked parses to short and the ID-like fields parse to int, so text that is not
				// a number throws before any assignment and the outer catch reports it.
				switch(lvDetails.SelectedItems[0].Index)
				{
					case 6: _node.Code = response; break;
					case 7: _node.Comments = response; break;
					case 10: _node.Locked = short.Parse(response); break;
					case 5: _node.Move(int.Parse(response)); break;
					case 0: _node.Title = response; break;
					case 8: _node.Link1ID = int.Parse(response); break;
					case 9: _node.Link2ID = int.Parse(response); break;
					case 13: _node.Other = int.Parse(response); break;
					case 14: _node.Other2 = int.Parse(response); break;
					case 15: _node.DisplayOrder = int.Parse(response); break;
				}

				// Update the Node
				try
				{
					// On failure, the in-memory node keeps the edited value and the lists are not
					// rebuilt. On success, all three lists are rebuilt from the saved node.
					ReportDeskData.UpdateNode(_node, this._user);
					MessageBox.Show(this, "Node Updated", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
					this.buildDetailView();
					this.buildChildrenList();
					this.buildAttibuteList();
				}
				catch(Exception ex)
				{
					MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// With zero or several attributes selected, the method returns early and both buttons keep
		/// their previous state.
		/// </summary>
		private void lvAttributes_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(lvAttributes.SelectedItems.Count != 1)
				return;

			ReportDeskAttribute.AttributeTypes attrType = (ReportDeskAttribute.AttributeTypes) lvAttributes.SelectedItems[0].Tag;
			
			// Both View Blob and View Node are enabled only for Blob-type attributes; every other
			// type disables both.
			if(attrType == ReportDeskAttribute.AttributeTypes.Blob)
			{
				this.cmdViewAttAsBlob.Enabled = true;
				this.cmdViewAttAsNode.Enabled = true;
				return;
			}

			this.cmdViewAttAsBlob.Enabled = false;
			this.cmdViewAttAsNode.Enabled = false;
		}

		private void cmdViewAttAsBlob_Click(object sender, System.EventArgs e)
		{
			if(lvAttributes.SelectedItems.Count != 1)
				return;

			try
			{
				// The value is parsed as a decimal and then cast to int, which truncates it:
				// "12.7" gives 12. A value beyond the int range throws, and the catch reports it.
				decimal val = decimal.Parse(lvAttributes.SelectedItems[0].SubItems[4].Text);

				int id = (int) val;
				
				if(id <= 0)
				{
					MessageBox.Show(this, "Blob ID will never be less than or equal to 0.", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				frmBlobViewer viewer = new frmBlobViewer(ReportDeskData.GetBlob(id, -1, this._user), this._user);
				viewer.ShowDialog(this);
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle);
			}
		}

		private void cmdViewAttAsNode_Click(object sender, System.EventArgs e)
		{
			if(lvAttributes.SelectedItems.Count != 1)
				return;

			try
			{
				// Uses the same decimal-to-int truncation as the blob button, so "3.0" opens node
				// 3.
				decimal val = decimal.Parse(lvAttributes.SelectedItems[0].SubItems[4].Text);
				int id = (int) val;
				
				if(id <= 0)
				{
					MessageBox.Show(this, "Node ID will never be less than or equal to 0.", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				NodeDetailsViewer viewer = new NodeDetailsViewer(ReportDeskData.GetNode(id, -1, this._user, ReportDeskSecurity.SecurityModes.System), this._user);
				viewer.ShowDialog(this);
			}
			catch(Exception ex)
			{
				MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle);
			}
		}
	}
}
