/*
 * Lets several user profiles be edited together: a tree on the left picks which settings section
 * the property grid on the right shows. The tree is built on Load from the first selected
 * profile's product list, with captions translated by the UserProfile culture object. Selecting a
 * node wraps the matching section of every selected profile and passes the array to setObject, so
 * the grid edits that section across all profiles at once. OK and Cancel only set DialogResult and
 * close.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;

using Agora.Setup;
using Agora.Setup.ProfileWrapper;
using Agora.Gateway;
using Agora.Engine;
using Agora.Setup.GlobalisedProperty.Common;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for frmMultiProfileEdit.
	/// </summary>
	public partial class frmMultiProfileEdit : System.Windows.Forms.Form
	{
		
		/// <summary>
		/// Profiles being edited; index 0 also decides which product nodes the tree shows.
		/// </summary>
		private Agora.Engine.csDtoUserProfileItem[] _selectedProfiles;
		UserProfile _userProfile;
		
		/// <summary>
		/// The handlers are attached after InitializeComponent because the tree view field is null
		/// before it runs; Dispose removes the same three.
		/// </summary>
		public frmMultiProfileEdit(UserProfile profileObj, Agora.Engine.csDtoUserProfileItem[] selectedProfiles)
		{
			InitializeComponent();
			_selectedProfiles = selectedProfiles;
            _userProfile = profileObj;
			this.tvOptionsSelection.BeforeExpand += new TreeViewCancelEventHandler(tvOptionsSelection_BeforeExpand);
			this.tvOptionsSelection.AfterSelect += new TreeViewEventHandler(tvOptionsSelection_AfterSelect);
			this.Load += new EventHandler(frmMultiProfileEdit_Load);
		}

		private void frmMultiProfileEdit_Load(object sender, EventArgs e)
		{
			setupSelectionTree(tvOptionsSelection);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				this.Load -= new EventHandler(frmMultiProfileEdit_Load);
				this.tvOptionsSelection.AfterSelect -= new TreeViewEventHandler(tvOptionsSelection_AfterSelect);
				this.tvOptionsSelection.BeforeExpand -= new TreeViewCancelEventHandler(tvOptionsSelection_BeforeExpand);
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		public void setObject(object[] o)
		{
			// An exact type match sends profile items to the grid as a multi-selection; anything
			// else, such as the section wrappers, goes into a GlobalisedArrayHolder first. o needs
			// at least one element, since o[0] is read.
			if(o[0].GetType() == typeof(csDtoUserProfileItem))
			{
				propertyGrid1.SelectedObjects = o;
			}
			else
			{
				GlobalisedArrayHolder globalList = new GlobalisedArrayHolder(o);
				propertyGrid1.SelectedObject = globalList;
			}
		}

		private void setupSelectionTree(TreeView tv)
		{
			tv.Nodes.Clear();
			TreeNode productNode, tNode;
			TreeNode rootNode;

			// add product nodes
			rootNode = new TreeNode(_userProfile.oCulture.TransMesPlus("@PRODUCTS"));	
			rootNode.Tag = "PRODUCT";
			// With no product list the Products root is still added, just with no children.
			if(_selectedProfiles[0].Settings.Products.Item != null)
			{
				for (int i = 0; i < _selectedProfiles[0].Settings.Products.Item.Length; i++)
				{
					// add product nodes
					productNode = new TreeNode(_selectedProfiles[0].Settings.Products.Item[i].Description);

					tNode = new TreeNode(_userProfile.oCulture.TransMesPlus("@USER_DETAILS"));
					tNode.Tag = "PRODUCT_USERDETAILS";
					productNode.Nodes.Add(tNode);

					tNode = new TreeNode(_userProfile.oCulture.TransMesPlus("@OPTIONS"));
					tNode.Tag = "PRODUCT_OPTIONS";
					productNode.Nodes.Add(tNode);

					tNode = new TreeNode(_userProfile.oCulture.TransMesPlus("@TRANS_LIMIT3"));
					tNode.Tag = "PRODUCT_TRANSLIMITS";
					productNode.Nodes.Add(tNode);

					// Disabled products are drawn gray, and BeforeExpand uses that colour to keep
					// them from being expanded.
					if (!_selectedProfiles[0].Settings.Products.Item[i].Enabled)
					{
						productNode.ForeColor = Color.Gray;
					}
					rootNode.Nodes.Add(productNode);
				}
			}
			tv.Nodes.Add(rootNode);

			// Add application nodes

			rootNode = new TreeNode(_userProfile.oCulture.TransMesPlus("@APPLICAT_PROG"));
			rootNode.Tag = "APPLICATION";
			tv.Nodes.Add(rootNode);
		}

		private void tvOptionsSelection_BeforeExpand(object sender, TreeViewCancelEventArgs e)
		{
			// Gray is the only marker of a disabled product, so changing the colour in
			// setupSelectionTree changes what is blocked here.
			if (e.Node.ForeColor == Color.Gray)
			{
				e.Cancel = true;
			}
		}

		private void tvOptionsSelection_AfterSelect(object sender, TreeViewEventArgs e)
		{
			try
			{
				// Product nodes carry no tag, so selecting one does nothing; only section and root
				// nodes load the grid.
				if (this.tvOptionsSelection.SelectedNode.Tag == null)
				{
					return;
				}
			
				if (this.tvOptionsSelection.SelectedNode.Tag.GetType().FullName == "Agora.Engine.csDtoUserProfileProductItem")
				{ 
					this.tvOptionsSelection.SelectedNode = this.tvOptionsSelection.SelectedNode.FirstNode;
				}
				else if (this.tvOptionsSelection.SelectedNode.Tag.GetType().FullName == "System.String")
				{
					// One slot per selected profile. With no selected profiles o is empty,
					// setObject throws, and the catch below reports it.
					object[] o = new object[_selectedProfiles.Length];

					int pi = 0;
					switch ((string)this.tvOptionsSelection.SelectedNode.Tag)
					{
						// Both root nodes show each profile's application settings.
						case "PRODUCT":
						case "APPLICATION":
							for (int j = 0; j < _selectedProfiles.Length; j++)
							{
								o[j] = new ProfileApplicationOptionsWrapper(_selectedProfiles[j].Settings.VisionApps, _userProfile);
							}
							break;
						case "PRODUCT_USERDETAILS":
							// The parent is a product node, and its Index is its position in the
							// first profile's product array. That index is used for every profile:
							// selecting Options under the second product reads Products.Item[1] in
							// each one, so all profiles must list their products in the same
							// order.
							pi = this.tvOptionsSelection.SelectedNode.Parent.Index;
							for (int j = 0; j < _selectedProfiles.Length; j++)
							{
								o[j] = new ProfileFentenoUserMappingWrapper(_selectedProfiles[j].Settings.Products.Item[pi].Mapping);
							}
							break;
						case "PRODUCT_ACCESSTABLES":
							pi = this.tvOptionsSelection.SelectedNode.Parent.Index;
							for (int j = 0; j < _selectedProfiles.Length; j++)
							{
								o[j] = new ProfileAlriVikettingsWrapper(_selectedProfiles[j].Settings.Products.Item[pi]);
							}
							break;
						case "PRODUCT_OPTIONS":
							pi = this.tvOptionsSelection.SelectedNode.Parent.Index;
							for (int j = 0; j < _selectedProfiles.Length; j++)
							{
								o[j] = new ProfileFentenoOptionsWrapper(_selectedProfiles[j].Settings.Products.Item[pi].Options.Item, _selectedProfiles[j].Settings.Products.Item[pi].Options.Groups.Item); ;
							}
							break;
						case "PRODUCT_VIEWS":
							pi = this.tvOptionsSelection.SelectedNode.Parent.Index;
							for (int j = 0; j < _selectedProfiles.Length; j++)
							{
								o[j] = new ProfileAlriVikettingsWrapper(_selectedProfiles[j].Settings.Products.Item[pi]);
							}
							break;
						case "PRODUCT_TRANSLIMITS":
							pi = this.tvOptionsSelection.SelectedNode.Parent.Index;
							for (int j = 0; j < _selectedProfiles.Length; j++)
							{
								o[j] = new ProfileFentenoTransactionLimitWrapper(_selectedProfiles[j].Settings.Products.Item[pi].TransLimit);
							}
							break;
					}
					setObject(o);
				}
			}
			catch (Exception ex)
			{
				// A failure while building wrappers, such as a product index missing from one
				// profile, is shown here instead of propagating.
				MessageBox.Show(ex.Message, "Error Displaying Data");
			}
		}

		private void cmdOK_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		private void cmdCancel_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}
	}
}
