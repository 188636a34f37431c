/*
 * A modal dialog for creating or editing one user profile: a code and description box, a tree of
 * pages on the left, and a panel on the right that holds one editor control for the chosen page.
 * Before showing it, the caller passes in the UserProfile helper, the profile item and the
 * new-or-existing flag; the Load handler then builds the tree from the profile's products and
 * fills the two text boxes. Each tree selection first copies the editor in the panel back into the
 * profile and disposes it, then creates the editor that matches the new node's string tag. OK runs
 * the same copy-back, then adds or updates the profile through UserProfile, and on any error shows
 * a message and keeps the dialog open.
 */
using System.Collections.Generic;
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Engine;
using System.Linq;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for frmUserProfileEdit.
	/// </summary>
	public class frmUserProfileEdit : System.Windows.Forms.Form
	{
		/// <summary>
		/// Expected to hold a single editor control at a time; the copy-back code in AfterSelect
		/// and OK reads only Controls[0].
		/// </summary>
		private System.Windows.Forms.Panel userProfileOptionsPanel;
		private System.Windows.Forms.Label lblProfileCode;
		private System.Windows.Forms.TextBox txtProfileCode;
		private System.Windows.Forms.TextBox txtProfileDesc;
		private System.Windows.Forms.Label lblProfileDesc;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.Button cmdOK;
		/// <summary>
		/// The designer's sample nodes are cleared by setupSelectionTree on Load, so the nodes a
		/// user sees come only from the profile data.
		/// </summary>
		private System.Windows.Forms.TreeView tvOptionsSelection;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// The caller's own object, edited in place by every page change and by OK; getUserProfile
		/// returns this same reference.
		/// </summary>
		private Agora.Engine.csDtoUserProfileItem currentProfile = null;
		/// <summary>
		/// Index into Settings.Products.Item of the product whose editor is in the panel; it is
		/// read when that editor is saved, so it must still refer to the previous page at that
		/// moment.
		/// </summary>
		private int currentProductIndex = 0;
		/// <summary>
		/// Chooses add or update on OK and whether the code box can be edited.
		/// </summary>
		private bool isNew = false;
		/// <summary>
		/// Must be set through setUserProfilesObject before Load, because building the tree always
		/// dereferences it for the application nodes, even under Mono.
		/// </summary>
		private UserProfile oUserProfile = null;
		public Agora.Gateway.csCulture oCulture = null;
		/// <summary>
		/// When true, the product section uses fixed English labels, the Mono transaction-limit
		/// editor is used, and panel controls are not translated.
		/// </summary>
		private bool IsRunningWithMONO;

		/// <summary>
		/// Designer layout; the "textBox1" and "textBox2" texts are overwritten by loadProfileData,
		/// and the tree nodes made here are removed on Load.
		/// </summary>
		private void InitializeComponent()
		{
			System.Windows.Forms.TreeNode treeNode1 = new System.Windows.Forms.TreeNode("User Details");
			System.Windows.Forms.TreeNode treeNode2 = new System.Windows.Forms.TreeNode("Access Tables");
			System.Windows.Forms.TreeNode treeNode3 = new System.Windows.Forms.TreeNode("Options");
			System.Windows.Forms.TreeNode treeNode4 = new System.Windows.Forms.TreeNode("Product Views");
			System.Windows.Forms.TreeNode treeNode5 = new System.Windows.Forms.TreeNode("Transaction Limits");
			System.Windows.Forms.TreeNode treeNode6 = new System.Windows.Forms.TreeNode("SS4", new System.Windows.Forms.TreeNode[] {
																																  treeNode1,
																																  treeNode2,
																																  treeNode3,
																																  treeNode4,
																																  treeNode5});
			System.Windows.Forms.TreeNode treeNode7 = new System.Windows.Forms.TreeNode("User Details");
			System.Windows.Forms.TreeNode treeNode8 = new System.Windows.Forms.TreeNode("Access Tables");
			System.Windows.Forms.TreeNode treeNode9 = new System.Windows.Forms.TreeNode("Options");
			System.Windows.Forms.TreeNode treeNode10 = new System.Windows.Forms.TreeNode("Product Views");
			System.Windows.Forms.TreeNode treeNode11 = new System.Windows.Forms.TreeNode("Transaction Limits");
			System.Windows.Forms.TreeNode treeNode12 = new System.Windows.Forms.TreeNode("SS5", new System.Windows.Forms.TreeNode[] {
																																  treeNode7,
																																  treeNode8,
																																  treeNode9,
																																  treeNode10,
																																  treeNode11});
			System.Windows.Forms.TreeNode treeNode13 = new System.Windows.Forms.TreeNode("Products", new System.Windows.Forms.TreeNode[] {
																																treeNode6,
																																treeNode12});
			System.Windows.Forms.TreeNode treeNode14 = new System.Windows.Forms.TreeNode("Vision XL");
			System.Windows.Forms.TreeNode treeNode15 = new System.Windows.Forms.TreeNode("Vision Word");
			System.Windows.Forms.TreeNode treeNode16 = new System.Windows.Forms.TreeNode("Vision Executive");
			System.Windows.Forms.TreeNode treeNode17 = new System.Windows.Forms.TreeNode("Alert");
			System.Windows.Forms.TreeNode treeNode18 = new System.Windows.Forms.TreeNode("Vision Applications", new System.Windows.Forms.TreeNode[] {
																																					treeNode14,
																																					treeNode15,
																																					treeNode16,
																																					treeNode17});
			System.Windows.Forms.TreeNode treeNode19 = new System.Windows.Forms.TreeNode("Other");
			this.userProfileOptionsPanel = new System.Windows.Forms.Panel();
			this.lblProfileCode = new System.Windows.Forms.Label();
			this.txtProfileCode = new System.Windows.Forms.TextBox();
			this.txtProfileDesc = new System.Windows.Forms.TextBox();
			this.lblProfileDesc = new System.Windows.Forms.Label();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.cmdOK = new System.Windows.Forms.Button();
			this.tvOptionsSelection = new System.Windows.Forms.TreeView();
			this.SuspendLayout();
			// 
			// userProfileOptionsPanel
			// 
			this.userProfileOptionsPanel.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.userProfileOptionsPanel.AutoScroll = true;
			this.userProfileOptionsPanel.Location = new System.Drawing.Point(176, 74);
			this.userProfileOptionsPanel.Name = "userProfileOptionsPanel";
			this.userProfileOptionsPanel.Size = new System.Drawing.Size(384, 370);
			this.userProfileOptionsPanel.TabIndex = 1;
			// 
			// lblProfileCode
			// 
			this.lblProfileCode.Location = new System.Drawing.Point(12, 14);
			this.lblProfileCode.Name = "lblProfileCode";
			this.lblProfileCode.Size = new System.Drawing.Size(112, 13);
			this.lblProfileCode.TabIndex = 2;
			this.lblProfileCode.Tag = "@CODE";
			this.lblProfileCode.Text = "Profile Code";
			// 
			// txtProfileCode
			// 
			this.txtProfileCode.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.txtProfileCode.Location = new System.Drawing.Point(152, 10);
			this.txtProfileCode.Name = "txtProfileCode";
			this.txtProfileCode.Size = new System.Drawing.Size(400, 18);
			this.txtProfileCode.TabIndex = 3;
			this.txtProfileCode.Text = "textBox1";
			// 
			// txtProfileDesc
			// 
			this.txtProfileDesc.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.txtProfileDesc.Location = new System.Drawing.Point(152, 37);
			this.txtProfileDesc.Name = "txtProfileDesc";
			this.txtProfileDesc.Size = new System.Drawing.Size(400, 18);
			this.txtProfileDesc.TabIndex = 5;
			this.txtProfileDesc.Text = "textBox2";
			// 
			// lblProfileDesc
			// 
			this.lblProfileDesc.Location = new System.Drawing.Point(12, 41);
			this.lblProfileDesc.Name = "lblProfileDesc";
			this.lblProfileDesc.Size = new System.Drawing.Size(116, 13);
			this.lblProfileDesc.TabIndex = 4;
			this.lblProfileDesc.Tag = "@DESCRIPTION";
			this.lblProfileDesc.Text = "Profile Description";
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(485, 449);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 21);
			this.cmdCancel.TabIndex = 6;
			this.cmdCancel.Tag = "@CANCEL";
			this.cmdCancel.Text = "cmdCancel";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// cmdOK
			// 
			this.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.cmdOK.Location = new System.Drawing.Point(407, 449);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(75, 21);
			this.cmdOK.TabIndex = 7;
			this.cmdOK.Tag = "@OK";
			this.cmdOK.Text = "cmdOK";
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// tvOptionsSelection
			// 
			this.tvOptionsSelection.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left);
			this.tvOptionsSelection.HideSelection = false;
			this.tvOptionsSelection.Location = new System.Drawing.Point(0, 74);
			this.tvOptionsSelection.Name = "tvOptionsSelection";
			treeNode1.Name = "";
			treeNode1.Text = "User Details";
			treeNode2.Name = "";
			treeNode2.Text = "Access Tables";
			treeNode3.Name = "";
			treeNode3.Text = "Options";
			treeNode4.Name = "";
			treeNode4.Text = "Product Views";
			treeNode5.Name = "";
			treeNode5.Text = "Transaction Limits";
			treeNode6.Name = "";
			treeNode6.Text = "SS4";
			treeNode7.Name = "";
			treeNode7.Text = "User Details";
			treeNode8.Name = "";
			treeNode8.Text = "Access Tables";
			treeNode9.Name = "";
			treeNode9.Text = "Options";
			treeNode10.Name = "";
			treeNode10.Text = "Product Views";
			treeNode11.Name = "";
			treeNode11.Text = "Transaction Limits";
			treeNode12.Name = "";
			treeNode12.Text = "SS5";
			treeNode13.Name = "";
			treeNode13.Text = "Products";
			treeNode14.Name = "";
			treeNode14.Text = "Vision XL";
			treeNode15.Name = "";
			treeNode15.Text = "Vision Word";
			treeNode16.Name = "";
			treeNode16.Text = "Vision Executive";
			treeNode17.Name = "";
			treeNode17.Text = "Alert";
			treeNode18.Name = "";
			treeNode18.Text = "Vision Applications";
			treeNode19.Name = "";
			treeNode19.Text = "Other";
			this.tvOptionsSelection.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
																							treeNode13,
																							treeNode18,
																							treeNode19});
			this.tvOptionsSelection.Size = new System.Drawing.Size(176, 370);
			this.tvOptionsSelection.TabIndex = 8;
			// 
			// frmUserProfileEdit
			// 
			this.AcceptButton = this.cmdOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(568, 471);
			this.Controls.Add(this.tvOptionsSelection);
			this.Controls.Add(this.cmdOK);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.txtProfileDesc);
			this.Controls.Add(this.lblProfileDesc);
			this.Controls.Add(this.txtProfileCode);
			this.Controls.Add(this.lblProfileCode);
			this.Controls.Add(this.userProfileOptionsPanel);
			this.MinimumSize = new System.Drawing.Size(472, 379);
			this.Name = "frmUserProfileEdit";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Tag = "@USER_PROFILE";
			this.Text = "frmUserProfileEdit";
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		public frmUserProfileEdit(bool IsRunningWithMONO)
		{
			//
			// Required for Windows Form Designer support
			//
			this.InitializeComponent();
			// Handlers are wired here but Load only fires when the form is shown, after the
			// caller's setter calls, so the data it needs is in place by then.
			this.Load += new System.EventHandler(frmUserProfileEdit_Load);
            tvOptionsSelection.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(tvOptionsSelection_AfterSelect);
            tvOptionsSelection.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(tvOptionsSelection_BeforeExpand);
			// Stored after InitializeComponent; nothing reads it until Load.
			this.IsRunningWithMONO = IsRunningWithMONO;
		}

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing)
		{
			// The handlers attached in the constructor are detached only on a disposing call,
			// before the designer components are released.
			if( disposing )
			{
				this.Load -= new System.EventHandler(frmUserProfileEdit_Load);
                tvOptionsSelection.AfterSelect -= new System.Windows.Forms.TreeViewEventHandler(tvOptionsSelection_AfterSelect);
                tvOptionsSelection.BeforeExpand -= new System.Windows.Forms.TreeViewCancelEventHandler(tvOptionsSelection_BeforeExpand);
                if(components != null)
					components.Dispose();
			}
			// Always reached, whether or not disposing is true.
			base.Dispose( disposing );
		}

		/// <summary>
		/// The tree is built before the text boxes are filled; both read currentProfile, so a
		/// missing profile surfaces here as an error message.
		/// </summary>
		private void frmUserProfileEdit_Load(object sender, System.EventArgs e)
		{
			setupSelectionTree();
			loadProfileData();
		}

		/// <summary>
		/// Set Up User Profiles object
		/// </summary>
		/// <param name="prof">User Profiles</param>
		public void setUserProfilesObject(UserProfile prof)
		{
			this.oUserProfile = prof;
			// Kept separately so the OK handler can build its messages from it.
			this.oCulture = prof.oCulture;
		}

		/// <summary>
		/// Store current user profile data.
		/// </summary>
		/// <param name="profile"></param>
		public void setUserProfile(csDtoUserProfileItem profile)
		{
			// Held by reference, not copied; edits made in the dialog change the caller's object.
			this.currentProfile = profile;
		}

		/// <summary>
		/// Indicate if profile being created is new.
		/// </summary>
		/// <param name="isnew"></param>
		public void setIsNew(bool isnew)
		{
			// Read both on Load, to lock the code box, and on OK, to pick add or update.
			this.isNew = isnew;
		}

		/// <summary>
		/// Return the user profile.
		/// </summary>
		/// <param name="err"></param>
		/// <returns></returns>
		public csDtoUserProfileItem getUserProfile(ref string err)
		{
			// The err argument is not set; the returned object carries whatever the dialog wrote
			// into it.
			return this.currentProfile;
		}
		
		/// <summary>
		/// Load the profile data onto the form.
		/// </summary>
		void loadProfileData()
		{
			// A null profile raises NullReferenceException here, which the catch reports with the
			// failing method's name as the caption.
			try
			{
				txtProfileCode.Text = this.currentProfile.Code;
				// For an existing profile the code box is disabled, so OK writes back the code
				// that was loaded.
				if (!this.isNew)
				{
					//Make code box read-only
					txtProfileCode.Enabled = false;
				}
				txtProfileDesc.Text = this.currentProfile.Description;
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, ex.TargetSite.Name);
			}
		}

		/// <summary>
		/// Sets up the tree selection on the left side of the form.
		/// </summary>
		void setupSelectionTree()
		{
			// Any failure part way through leaves a partly built tree and shows a message box.
			try
			{
				tvOptionsSelection.Nodes.Clear();
				TreeNode tn1 = null, tn2 = null;
                string newstring = "";
                // Under Mono the literal English label is used instead of a culture lookup; the
                // same choice repeats for each product sub-page label below.
                if (IsRunningWithMONO)
                {
                    newstring = "Products";
                }
                else
                {
                    newstring = oUserProfile.oCulture.TransMesPlus("@PRODUCTS"); // "Products";
                }
				tn1 = new TreeNode(newstring);
				// The string tag is what AfterSelect switches on; "PRODUCT" opens no editor.
				tn1.Tag = "PRODUCT";
				// With a null product array the Products node is added with no children.
				if (this.currentProfile.Settings.Products.Item != null)
				{
					for (int products = 0; products < this.currentProfile.Settings.Products.Item.Length; products++)
					{
						// Products are added in array order, so a product node's Index under the
						// Products node equals its index in Settings.Products.Item, which
						// AfterSelect relies on.
						tn2 = new TreeNode(this.currentProfile.Settings.Products.Item[products].Description);
                        if (IsRunningWithMONO)
                        {
                            newstring = "User Details";
                        }
                        else
                        {
                            newstring = oUserProfile.oCulture.TransMesPlus("@USER_DETAILS"); //"User Details";
                        }
						// Each product gets the same five child pages; their tags pick the editor
						// control in AfterSelect.
						TreeNode tn3 = new TreeNode(newstring);	//3
						tn3.Tag = "PRODUCT_USERDETAILS";
						tn2.Nodes.Add(tn3);
                        if (IsRunningWithMONO)
                        {
                            newstring = "Access Tables";
                        }
                        else
                        {
                            newstring = oUserProfile.oCulture.TransMesPlus("@ACCESS_TABLES"); //"Access Tables";
                        }
						tn3 = new TreeNode(newstring); //3
						tn3.Tag = "PRODUCT_ACCESSTABLES";
						tn2.Nodes.Add(tn3);
                        if (IsRunningWithMONO)
                        {
                            newstring = "Options";
                        }
                        else
                        {
                            newstring = oUserProfile.oCulture.TransMesPlus("@OPTIONS"); //"Options";
                        }
						tn3 = new TreeNode(newstring); //3
						tn3.Tag = "PRODUCT_OPTIONS";
						tn2.Nodes.Add(tn3);
                        if (IsRunningWithMONO)
                        {
                            newstring = "Product Views";
                        }
                        else
                        {
                            newstring = oUserProfile.oCulture.TransMesPlus("@PRODUCT_VIEWS"); //"Product Views";
                        }
						tn3 = new TreeNode(newstring);//3
						tn3.Tag = "PRODUCT_VIEWS";
						tn2.Nodes.Add(tn3);
                        if (IsRunningWithMONO)
                        {
                            newstring = "Transaction Limit";
                        }
                        else
                        {
                            newstring = oUserProfile.oCulture.TransMesPlus("@TRANS_LIMIT3"); // "Transaction Limits";
                        }
						tn3 = new TreeNode(newstring);//3
						tn3.Tag = "PRODUCT_TRANSLIMITS";
						tn2.Nodes.Add(tn3);

						// Grey marks a disabled product; BeforeExpand refuses to expand grey
						// nodes, so their pages cannot be opened by expanding.
						if (!this.currentProfile.Settings.Products.Item[products].Enabled)
						{
							//Make the colour of the text grey.
							tn2.ForeColor = Color.Gray;
						}

						tn1.Nodes.Add(tn2);
					}
				}
				tvOptionsSelection.Nodes.Add(tn1);
				// The application section is always labelled through the culture, and its root
				// node gets no tag, so selecting it only saves and clears the current editor.
				TreeNode tn4 = new TreeNode(this.oUserProfile.oCulture.TransMesPlus("@APPLICAT_PROG"));//"Applications Programming");
				tn1.Tag = "APPLICATION";
				tn2 = new TreeNode(oUserProfile.oCulture.TransMesPlus("@VISION_XL")); //("Vision XL");
				// All five application pages open the same editor type and differ only by the type
				// passed to setType.
				tn2.Tag = "APPLICATION_XL";
				tn4.Nodes.Add(tn2);
				tn2 = new TreeNode(oUserProfile.oCulture.TransMesPlus("@VISION_WORD&")); //"Vision Word");
				tn2.Tag = "APPLICATION_WORD";
				tn4.Nodes.Add(tn2);
				tn2 = new TreeNode(oUserProfile.oCulture.TransMesPlus("@VISION_EXEC")); //"Vision Executive");
				tn2.Tag = "APPLICATION_EXEC";
				tn4.Nodes.Add(tn2);
				tn2 = new TreeNode(oUserProfile.oCulture.TransMesPlus("@VISION_ALERT")); //"Alert");
				tn2.Tag = "APPLICATION_ALERT";
				tn4.Nodes.Add(tn2);
				tn2 = new TreeNode(oUserProfile.oCulture.TransMesPlus("@OTHER")); //"Other");
				tn2.Tag = "APPLICATION_OTHER";
				tn4.Nodes.Add(tn2);
				tvOptionsSelection.Nodes.Add(tn4);	
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, ex.TargetSite.Name);
			}
		}

		/// <summary>
		/// Handle a selection in the tree list.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void tvOptionsSelection_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			// Errors from saving the old editor or building the new one end in one message box; by
			// then the old editor may already have been removed.
			try
			{

				string err = "";

				//Store any details from current control.
				Control.ControlCollection controls = this.userProfileOptionsPanel.Controls;
				// Copy-back must run before currentProductIndex changes below, since it writes
				// into the product that the outgoing editor was showing.
				if (this.userProfileOptionsPanel.Controls.Count > 0)
				{
					Control ctlOld = this.userProfileOptionsPanel.Controls[0];
					// Matched by full type name; a control of any other type would stay in the
					// panel beside the new editor.
					switch (ctlOld.GetType().FullName)
					{
						case ("Agora.Setup.ctlUserProfileProductUserMapping"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].Mapping = ((ctlUserProfileProductUserMapping)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case ("Agora.Setup.ctlUserProfileProductAccessTables"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].SuppressTables.Item = ((ctlUserProfileProductAccessTables)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case ("Agora.Setup.ctlUserProfileProductTransLimit"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].TransLimit = ((ctlUserProfileProductTransLimit)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case ("Agora.Setup.ctlUserProfileProductTransLimitMONO"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].TransLimit = ((ctlUserProfileProductTransLimitMONO)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case ("Agora.Setup.ctlUserProfileProductOptions"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].Options.Item = ((ctlUserProfileProductOptions)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case ("Agora.Setup.ctlUserProfileProductViews"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].Views.Item = ((ctlUserProfileProductViews)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case ("Agora.Setup.ctlUserProfileVisionAppOptions"):
							// Copied element by element into the existing VisionApps array; if the
							// editor returns more flags than that array holds, the index error
							// goes to the catch.
							bool[] settings = ((ctlUserProfileVisionAppOptions)ctlOld).getData();
							for (int app = 0; app < settings.Length; app++)
							{
								this.currentProfile.Settings.VisionApps[app] = settings[app];
							}
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
					}
				}
				//Test what is about to show.
				if (this.tvOptionsSelection.SelectedNode.Tag == null)
				{
					return;
				}
				// Nodes built in this file carry string tags or none; a node tagged with a product
				// item is redirected to its first child, which raises AfterSelect again.
				switch(this.tvOptionsSelection.SelectedNode.Tag.GetType().FullName)
				{
					case"Agora.Engine.csDtoUserProfileProductItem":
						this.tvOptionsSelection.SelectedNode = this.tvOptionsSelection.SelectedNode.FirstNode;
						break;

					case"System.String":
						csDtoUserProfileProductItem pItem = null;
						Control ctl = null;
						
						switch((string)(this.tvOptionsSelection.SelectedNode.Tag))
						{
						// Root-level tags open no editor.
						case("PRODUCT"):
							break;
						case("APPLICATION"):
							break;
						case("PRODUCT_USERDETAILS"):
							// The selected page's parent is the product node, whose index matches
							// the product array (for example, the third product's Access Tables
							// page gives index 2).
							this.currentProductIndex = this.tvOptionsSelection.SelectedNode.Parent.Index;
							pItem = this.currentProfile.Settings.Products.Item[this.currentProductIndex];
							ctl = new ctlUserProfileProductUserMapping(this.oUserProfile);
							((ctlUserProfileProductUserMapping)ctl).setData(pItem.Mapping, pItem.Code);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;
						case("PRODUCT_ACCESSTABLES"):
							this.currentProductIndex = this.tvOptionsSelection.SelectedNode.Parent.Index;
							pItem = this.currentProfile.Settings.Products.Item[this.currentProductIndex];
							ctl = new ctlUserProfileProductAccessTables(this.oUserProfile);
							// The full table list is fetched on each visit; a non-empty err aborts
							// before the editor is added, leaving the panel empty.
							csDtoTableItem[] tableList = this.oUserProfile.getCompleteTableList(pItem.FentenoCode, ref err);
							if (err != "") throw new Exception(err);
							((ctlUserProfileProductAccessTables)ctl).setData(tableList, pItem.SuppressTables.Item);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;
						case("PRODUCT_OPTIONS"):
							this.currentProductIndex = this.tvOptionsSelection.SelectedNode.Parent.Index;
							pItem = this.currentProfile.Settings.Products.Item[this.currentProductIndex];
							ctl = new ctlUserProfileProductOptions(this.oUserProfile);
							((ctlUserProfileProductOptions)ctl).setData(pItem.Options.Groups.Item, pItem.Options.Item);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;
						case("PRODUCT_VIEWS"):
							this.currentProductIndex = this.tvOptionsSelection.SelectedNode.Parent.Index;
							pItem = this.currentProfile.Settings.Products.Item[this.currentProductIndex];
							ctl = new ctlUserProfileProductViews(this.oUserProfile);
							((ctlUserProfileProductViews)ctl).setData(pItem.Views.Item);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;
						case("PRODUCT_TRANSLIMITS"):
							// Both variants read and write the same TransLimit field, so the saved
							// data does not depend on which editor was shown.
							if (IsRunningWithMONO)
                            {
                                this.currentProductIndex = this.tvOptionsSelection.SelectedNode.Parent.Index;
                                pItem = this.currentProfile.Settings.Products.Item[this.currentProductIndex];
								ctl = new ctlUserProfileProductTransLimitMONO(this.oUserProfile);
								((ctlUserProfileProductTransLimitMONO)ctl).setData(pItem.TransLimit);
							}
                            else
                            {
                                this.currentProductIndex = this.tvOptionsSelection.SelectedNode.Parent.Index;
                                pItem = this.currentProfile.Settings.Products.Item[this.currentProductIndex];
                                ctl = new ctlUserProfileProductTransLimit(this.oUserProfile);
                                ((ctlUserProfileProductTransLimit)ctl).setData(pItem.TransLimit);
                            }
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;
						// Every application page edits the shared VisionApps array, and the save
						// step copies the whole array back, not only one application's flags.
						case("APPLICATION_XL"):
							ctl = new ctlUserProfileVisionAppOptions(this.oUserProfile);
							((ctlUserProfileVisionAppOptions)ctl).setType(ctlUserProfileVisionAppOptions.PROFILE_APP_TYPE.XL);
							((ctlUserProfileVisionAppOptions)ctl).setData(this.currentProfile.Settings.VisionApps);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;
						case("APPLICATION_WORD"):
							ctl = new ctlUserProfileVisionAppOptions(this.oUserProfile);
							((ctlUserProfileVisionAppOptions)ctl).setType(ctlUserProfileVisionAppOptions.PROFILE_APP_TYPE.WORD);
							((ctlUserProfileVisionAppOptions)ctl).setData(this.currentProfile.Settings.VisionApps);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;
						case("APPLICATION_EXEC"):
							ctl = new ctlUserProfileVisionAppOptions(this.oUserProfile);
							((ctlUserProfileVisionAppOptions)ctl).setType(ctlUserProfileVisionAppOptions.PROFILE_APP_TYPE.EXEC);
							((ctlUserProfileVisionAppOptions)ctl).setData(this.currentProfile.Settings.VisionApps);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;

						case("APPLICATION_ALERT"):
							ctl = new ctlUserProfileVisionAppOptions(this.oUserProfile);
							((ctlUserProfileVisionAppOptions)ctl).setType(ctlUserProfileVisionAppOptions.PROFILE_APP_TYPE.ALERT);
							((ctlUserProfileVisionAppOptions)ctl).setData(this.currentProfile.Settings.VisionApps);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;

						case("APPLICATION_OTHER"):
							ctl = new ctlUserProfileVisionAppOptions(this.oUserProfile);
							((ctlUserProfileVisionAppOptions)ctl).setType(ctlUserProfileVisionAppOptions.PROFILE_APP_TYPE.OTHER);
							((ctlUserProfileVisionAppOptions)ctl).setData(this.currentProfile.Settings.VisionApps);
							this.userProfileOptionsPanel.Controls.Add(ctl);
							break;
						}
						//Check if can be translated

                        if (!IsRunningWithMONO)
                        {
							// The controls variable is the panel's live collection, so the newly
							// added editor is translated into the culture's language.
							oUserProfile.oCulture.TransWindowsControls(ref controls, oUserProfile.oCulture.Language);
						}

						break;
				}
			}
			catch (Exception ex)
			{
				// The caption is a fixed English string rather than a culture lookup.
				MessageBox.Show(ex.Message, "Error Displaying Data");
			}
		}

		/// <summary>
		/// In case the node has been missed by the AfterSelect event, disables
		/// its branches from being selected.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void tvOptionsSelection_BeforeExpand(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			// Only grey (disabled product) nodes are blocked; other nodes expand normally.
			if (e.Node.ForeColor == Color.Gray)
			{
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Cancel button handler
		/// </summary>
		/// <param name="sender">Standard param</param>
		/// <param name="e">Standard param</param>
		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			// Edits already copied into currentProfile by page changes stay in the caller's
			// object, because cancelling does not undo them.
			this.Close();
			this.Dispose();
		}

		/// <summary>
		/// OK button handler
		/// </summary>
		/// <param name="sender">Standard param</param>
		/// <param name="e">Standard param</param>
		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			// The save block below repeats AfterSelect's; a new editor type must be added to both
			// switches or its changes are lost on OK.
			string errorMessage = "";
			try
			{
				//Store any details from current control.
				Control.ControlCollection controls = this.userProfileOptionsPanel.Controls;
				if (this.userProfileOptionsPanel.Controls.Count > 0)
				{
					Control ctlOld = this.userProfileOptionsPanel.Controls[0];
					switch (ctlOld.GetType().FullName)
					{
						case("Agora.Setup.ctlUserProfileProductUserMapping"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].Mapping = ((ctlUserProfileProductUserMapping)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case("Agora.Setup.ctlUserProfileProductAccessTables"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].SuppressTables.Item = ((ctlUserProfileProductAccessTables)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case ("Agora.Setup.ctlUserProfileProductTransLimit"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].TransLimit = ((ctlUserProfileProductTransLimit)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case ("Agora.Setup.ctlUserProfileProductTransLimitMONO"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].TransLimit = ((ctlUserProfileProductTransLimitMONO)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case("Agora.Setup.ctlUserProfileProductOptions"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].Options.Item = ((ctlUserProfileProductOptions)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case("Agora.Setup.ctlUserProfileProductViews"):
							this.currentProfile.Settings.Products.Item[this.currentProductIndex].Views.Item = ((ctlUserProfileProductViews)ctlOld).getData();
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
						case("Agora.Setup.ctlUserProfileVisionAppOptions"):
							bool[] settings = ((ctlUserProfileVisionAppOptions)ctlOld).getData();
							for (int app = 0; app < settings.Length; app++)
							{
								this.currentProfile.Settings.VisionApps[app] = settings[app];
							}
							this.userProfileOptionsPanel.Controls.Remove(ctlOld);
							ctlOld.Dispose();
							break;
					}
				}

				//Store the details in the currentProfile object.
				this.currentProfile.Code = txtProfileCode.Text;
				// Written back before validation, so the caller's object holds these texts even if
				// the add or update fails.
				this.currentProfile.Description = txtProfileDesc.Text;

				//save/test all details via the UserProfiles object & send them back
				//to be saved to the database
				if (this.isNew)
				{
					//Just being created, so don't check existance as clashes will occur.
					//But test the code box has something in it!
					if (txtProfileCode.Text == "")
					{
						// Only new profiles are checked for an empty code, since existing ones
						// cannot change theirs.
						throw new Exception (this.oCulture.TransMes("@REQUIRED%", "@USER_PROFILE","","","",""));
					}
					// An add error is raised at once; an update error is raised by the shared
					// check just below.
					this.oUserProfile.addUserProfile(this.currentProfile, ref errorMessage);
					if (errorMessage != "") throw new Exception(errorMessage);
				}
				else
				{
					//Update the user profile for the selected user profile.
					this.oUserProfile.updateUserProfile(this.currentProfile, ref errorMessage);
				}

				// Both add and update report failure only through errorMessage, so any non-empty
				// text ends in the catch.
				if (errorMessage != "") 
					throw new Exception(errorMessage);

				// Reached only when the save reported no error.
				this.Close();
				this.Dispose();
				
			}
			catch (Exception ex)
			{
				// The caption comes from oCulture, so setUserProfilesObject must have been called
				// for the message to show.
				MessageBox.Show(ex.Message,oCulture.TransMesPlus("@USER_PROFILE"));// "User Profile");
				// cmdOK's DialogResult is OK, which would close a modal dialog; resetting it to
				// None keeps the form open so the user can correct the input.
				this.DialogResult = System.Windows.Forms.DialogResult.None;
				// Moving the selection back to the first root node raises AfterSelect when the
				// selection changes; that node's string tag opens no editor, so the panel is left
				// empty.
				this.tvOptionsSelection.SelectedNode = this.tvOptionsSelection.Nodes[0];
			}
		}
	}
}
