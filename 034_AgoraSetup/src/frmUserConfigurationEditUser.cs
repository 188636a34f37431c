/*
 * Edits one user, or creates one, through three pages chosen from a list on the left: user
 * details, integrated security and user mapping. Only one page control lives in userConfigPanel at
 * a time; on every selection change and on OK, that page's values are copied back into the
 * userDetails DTO and the control is removed and disposed before anything else happens. On a
 * selection change the newly chosen page is then built and filled from the DTO. The isNew flag
 * chooses between a fresh DTO built from the "guest" profile on Load and a DTO supplied through
 * setUserDetails. OK then either adds or saves the user through UserConfiguration; on failure the
 * dialog stays open.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using System.DirectoryServices;
using System.ComponentModel;
using Agora.Gateway;
using Agora.Engine;
using Agora.Common.UI.Controls;
using Agora.CommonUI;

namespace Agora.Setup
	{
public class frmUserConfigurationEditUser : System.Windows.Forms.Form
	{
		#region private vars
		private System.Windows.Forms.ListView lvUserConfigSelection;
		private System.Windows.Forms.ColumnHeader colUserConfigurationOptions;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel splitterPanel;
		private System.Windows.Forms.Panel okCancelPanel;
		private System.Windows.Forms.Panel userConfigPanel;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.Button cmdOK;
		private System.ComponentModel.Container components;

		/// <summary>
		/// Stays true unless setUserDetails is called, which must happen before the dialog is shown
		/// because Load reads this flag.
		/// </summary>
		private bool isNew=true;
		/// <summary>
		/// The working DTO that every page reads from and writes back to, and that getUserDetails
		/// returns.
		/// </summary>
		private csDtoUserAdminItem userDetails;
		private UserConfiguration oConfiguration;

        private bool IsRunningWithMONO;
		#endregion

		#region Windows Form Designer generated code
		private void InitializeComponent()
			{
			this.lvUserConfigSelection = new System.Windows.Forms.ListView();
			this.colUserConfigurationOptions = new System.Windows.Forms.ColumnHeader();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.splitterPanel = new System.Windows.Forms.Panel();
			this.userConfigPanel = new System.Windows.Forms.Panel();
			this.okCancelPanel = new System.Windows.Forms.Panel();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.cmdOK = new System.Windows.Forms.Button();
			this.splitterPanel.SuspendLayout();
			this.okCancelPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// lvUserConfigSelection
			// 
			this.lvUserConfigSelection.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																									 this.colUserConfigurationOptions});
			this.lvUserConfigSelection.Dock = System.Windows.Forms.DockStyle.Left;
			this.lvUserConfigSelection.Location = new System.Drawing.Point(0, 0);
			this.lvUserConfigSelection.MultiSelect = false;
			this.lvUserConfigSelection.Name = "lvUserConfigSelection";
			this.lvUserConfigSelection.Size = new System.Drawing.Size(98, 450);
			this.lvUserConfigSelection.TabIndex = 14;
			this.lvUserConfigSelection.UseCompatibleStateImageBehavior = false;
			this.lvUserConfigSelection.View = System.Windows.Forms.View.Details;
			// 
			// colUserConfigurationOptions
			// 
			this.colUserConfigurationOptions.Text = "Options";
			this.colUserConfigurationOptions.Width = 97;
			// 
			// splitter1
			// 
			this.splitter1.Location = new System.Drawing.Point(98, 0);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(3, 450);
			this.splitter1.TabIndex = 15;
			this.splitter1.TabStop = false;
			// 
			// splitterPanel
			// 
			this.splitterPanel.Controls.Add(this.userConfigPanel);
			this.splitterPanel.Controls.Add(this.okCancelPanel);
			this.splitterPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitterPanel.Location = new System.Drawing.Point(101, 0);
			this.splitterPanel.Name = "splitterPanel";
			this.splitterPanel.Size = new System.Drawing.Size(452, 450);
			this.splitterPanel.TabIndex = 16;
			// 
			// userConfigPanel
			// 
			this.userConfigPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.userConfigPanel.AutoScroll = true;
			this.userConfigPanel.Location = new System.Drawing.Point(0, 1);
			this.userConfigPanel.Name = "userConfigPanel";
			this.userConfigPanel.Size = new System.Drawing.Size(452, 420);
			this.userConfigPanel.TabIndex = 1;
			// 
			// okCancelPanel
			// 
			this.okCancelPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.okCancelPanel.Controls.Add(this.cmdCancel);
			this.okCancelPanel.Controls.Add(this.cmdOK);
			this.okCancelPanel.Location = new System.Drawing.Point(0, 420);
			this.okCancelPanel.Name = "okCancelPanel";
			this.okCancelPanel.Size = new System.Drawing.Size(452, 30);
			this.okCancelPanel.TabIndex = 0;
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(370, 7);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 21);
			this.cmdCancel.TabIndex = 12;
			this.cmdCancel.Tag = "@CANCEL";
			this.cmdCancel.Text = "cmdCancel";
			// 
			// cmdOK
			// 
			this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdOK.Location = new System.Drawing.Point(289, 7);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(75, 21);
			this.cmdOK.TabIndex = 11;
			this.cmdOK.Tag = "@OK";
			this.cmdOK.Text = "cmdOK";
			// 
			// frmUserConfigurationEditUser
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
			this.ClientSize = new System.Drawing.Size(553, 450);
			this.Controls.Add(this.splitterPanel);
			this.Controls.Add(this.splitter1);
			this.Controls.Add(this.lvUserConfigSelection);
			this.Name = "frmUserConfigurationEditUser";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Tag = "@USER_DETAILS";
			this.Text = "frmUserConfigurationEditUser";
			this.splitterPanel.ResumeLayout(false);
			this.okCancelPanel.ResumeLayout(false);
			this.ResumeLayout(false);

			}
		#endregion
		#region constructor / destructor , properties and overrides
		/// <summary>
		/// oConfiguration is assigned before InitializeComponent and read afterwards for the icon.
		/// </summary>
		public frmUserConfigurationEditUser(UserConfiguration oUserConfig, bool IsRunningWithMONO)
			{
			//
			// Required for Windows Form Designer support
			//
			this.oConfiguration = oUserConfig;
			InitializeComponent();
			this.Icon = this.oConfiguration.icon;
			
            this.IsRunningWithMONO = IsRunningWithMONO;
			this.Load += new EventHandler(this.frmUserConfigurationEditUser_Load);
			this.cmdOK.Click+= new EventHandler(this.cmdOK_Click);
			this.lvUserConfigSelection.SelectedIndexChanged+=new EventHandler(this.lvUserConfigSelection_SelectedIndexChanged);
			}
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
			{
			if( disposing )
				{
				this.Load-=new EventHandler(this.frmUserConfigurationEditUser_Load);
				this.cmdOK.Click-= new EventHandler(this.cmdOK_Click);
				if (components != null) 
					{
					components.Dispose();
					}
				}
			base.Dispose( disposing );
			}
		#endregion
		#region event handlers
		/// <summary>
		/// The three items must stay in this order, because their indices 0, 1 and 2 pick the page
		/// in lvUserConfigSelection_SelectedIndexChanged.
		/// </summary>
		private void frmUserConfigurationEditUser_Load(object sender, EventArgs e)
			{
			string err="";
			this.lvUserConfigSelection.Items.Clear();
			ListViewItem lvi = new ListViewItem("User Details");
			this.lvUserConfigSelection.Items.Add(lvi);
			lvi = new ListViewItem("Integrated Security");
			this.lvUserConfigSelection.Items.Add(lvi);
			lvi = new ListViewItem("User Mapping");
			this.lvUserConfigSelection.Items.Add(lvi);

			// A new user starts from the guest profile and its mappings, with an empty security
			// list rather than a null one.
			if (this.isNew)
				{
				this.userDetails =new csDtoUserAdminItem();
				this.userDetails.Password = new csDtoUserAdminPassword();
				this.userDetails.Profile = new csDtoUserAdminProfile();
				this.userDetails.Profile =this.oConfiguration.getUserAdminProfileItem("guest",ref err);
				this.userDetails.IntegratedSecurity = new csDtoUserAdminIntegratedSecurity();
				this.userDetails.IntegratedSecurity.Item = new csDtoUserAdminIntegratedSecurityItem[0];
				this.userDetails.ProductMapping= this.oConfiguration.getUserMappingListProfile("guest",ref err);
						
				}
			// Selecting the first item fires SelectedIndexChanged, which builds the details page;
			// the DTO must therefore already exist at this point.
			this.lvUserConfigSelection.Items[0].Selected=true;
			}
		#endregion
		
		/// <summary>
		/// The mappings are reloaded for this user and profile before isNew is cleared, so the
		/// first page shown already holds the user's own mappings.
		/// </summary>
		public void setUserDetails(csDtoUserAdminItem user)
			{
			string err="";
			this.userDetails=user;
			this.userDetails.ProductMapping=this.oConfiguration.getUserMappingList(user.Code,user.Profile.Code,ref err);
			this.isNew=false;
			}
		public csDtoUserAdminItem getUserDetails()
			{
			return this.userDetails;
			}

		#region privates

		/// <summary>
		/// Entries are paired by index, so the freshly loaded list pm must hold the same products
		/// in the same order. For example, if item 0 has Source PROFILE and item 1 is a user
		/// override, item 0 takes pm.Item[0].Details and item 1 is left as it is.
		/// </summary>
		private void mergeProductMappings(string profileCode)
			{
			/*
			 * Failing to do this would cause all the logon permissions to change when you changed the profile. When you selected a new profile,
			 * it would reload all the logon permissions based on the new profile. However, if you then switched back to the original profile,
			 * despite the fact that the profile had not changed (yet the User Details screen had been refreshed) the logon permissions reverted
			 * to the new profile, without the operator knowing.
			 * 
			 * This "Merge" replaces the new logon permissions (based on the profile) with the originally loaded logon permissions - but only for 
			 * inherited logon permissions (those from the profile, rather than the user override).
			 * 
			 */
			string err="";
			// start with a newly loaded product mapping list (ie, merge with any user overrides  that aren't set currently)
			csDtoUserAdminProductMapping pm = this.oConfiguration.getUserMappingListProfile(profileCode, ref err);
			// go through the current ProductMapping structure
			if (this.userDetails.ProductMapping.Item != null)
				{
				for (int i= 0; i< this.userDetails.ProductMapping.Item.Length; i++)
					{
					if (this.userDetails.ProductMapping.Item[i].Details.Source == LS_USER_PRODUCT_MAPPING_SOURCE.LS_USER_PRODUCT_MAPPING_SOURCE_PROFILE)
						{
						// if it is not an overridden capability
						// replace it with the initial loaded value
						this.userDetails.ProductMapping.Item[i].Details= pm.Item[i].Details;
						}
					}
				}
			}
		#endregion

		#region event handlers
		/// <summary>
		/// The page harvesting here repeats the selection handler, so the open page's edits are
		/// captured before the user is saved.
		/// </summary>
		private void cmdOK_Click(object sender, System.EventArgs e)
			{
			/*Close all the controls and collect the data.
			 *Then save/add the data
			 */
			string err="";
			try
				{
				Control ctl=null;
				for (int i = 0; i<this.userConfigPanel.Controls.Count;i++)
					{
					ctl=this.userConfigPanel.Controls[i];
					// Pages are matched by their full type name, so moving a page class to another
					// namespace or renaming it would stop its data from being collected.
					switch(ctl.GetType().FullName)
						{
						case "Agora.Setup.ctlUserConfigurationDefault":
							this.userDetails.Code=((ctlUserConfigurationDefault)ctl).getUserName();
							this.userDetails.Description=((ctlUserConfigurationDefault)ctl).getUserDesc();
							this.userDetails.Password = ((ctlUserConfigurationDefault)ctl).getPassword();
							this.userDetails.Profile = ((ctlUserConfigurationDefault)ctl).getUserProfile();
							// Merging right after the profile is read makes inherited mapping
							// entries follow the chosen profile while user overrides are kept.
							this.mergeProductMappings(this.userDetails.Profile.Code);
							this.userConfigPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						case "Agora.Setup.ctlUserConfigurationSecurity":
							this.userDetails.IntegratedSecurity = ((ctlUserConfigurationSecurity)ctl).getData();
							this.userConfigPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						case "Agora.Setup.ctlUserConfigurationMapping":
							this.userDetails.ProductMapping=((ctlUserConfigurationMapping)ctl).getData();
							this.userConfigPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						default:
							break;
						}
					}

				if (this.isNew)
					{
					//then add the user
					if (this.userDetails.Code == "")
						{
                        if (this.IsRunningWithMONO)
						    throw new Exception("User ID required");
                        else
						    throw new Exception(this.oConfiguration.oCulture.TransMes("@REQUIRED%", "@USERID", "", "", "", ""));
						}

					this.oConfiguration.addUser(this.userDetails, ref err);
					if (err != "") {throw new Exception(err);}
					}
				else
					{
					// save the user details
					this.oConfiguration.setUserDetails(this.userDetails, ref err);
					if (err != "") {throw new Exception(err);}
					}
				// Setting DialogResult ends the modal loop, so the caller's ShowDialog returns OK.
				this.DialogResult= DialogResult.OK;
				this.Hide();
				}
			catch(Exception ex)
				{
				MessageBox.Show(ex.Message, "Unable to Add/Edit User");
				// The open page was already removed above. Deselecting and then reselecting item 0
				// fires the selection handler twice, which rebuilds the details page from
				// userDetails so the operator can correct the input.
				this.lvUserConfigSelection.Items[0].Selected=false;
				this.lvUserConfigSelection.Items[0].Selected=true;
				}
			}

		/// <summary>
		/// This also fires when an item is deselected; with nothing selected, the panel is simply
		/// emptied.
		/// </summary>
		private void lvUserConfigSelection_SelectedIndexChanged(object sender, System.EventArgs e)
			{
			try
				{
				// The alias refers to the live collection, so translating it after the new page is
				// added also translates that page.
				Control.ControlCollection controls=this.userConfigPanel.Controls;
				Control ctl=null;
				for (int i = 0; i<this.userConfigPanel.Controls.Count;i++)
					{
					ctl=this.userConfigPanel.Controls[i];
					switch(ctl.GetType().FullName)
						{
						case "Agora.Setup.ctlUserConfigurationDefault":
							this.userDetails.Code=((ctlUserConfigurationDefault)ctl).getUserName();
							this.userDetails.Description=((ctlUserConfigurationDefault)ctl).getUserDesc();
							this.userDetails.Password = ((ctlUserConfigurationDefault)ctl).getPassword();
							this.userDetails.Profile = ((ctlUserConfigurationDefault)ctl).getUserProfile();
							this.mergeProductMappings(this.userDetails.Profile.Code);
							this.userConfigPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						case "Agora.Setup.ctlUserConfigurationSecurity":
							this.userDetails.IntegratedSecurity = ((ctlUserConfigurationSecurity)ctl).getData();
							this.userConfigPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						case "Agora.Setup.ctlUserConfigurationMapping":
							this.userDetails.ProductMapping=((ctlUserConfigurationMapping)ctl).getData();
							this.userConfigPanel.Controls.Remove(ctl);
							ctl.Dispose();
							break;
						default:
							break;
						}
					}
				if (this.lvUserConfigSelection.SelectedIndices.Count > 0)
					{
					// Case 0 builds the details page, case 1 the integrated security page and case
					// 2 the mapping page; each is filled from the same userDetails DTO.
					switch (this.lvUserConfigSelection.SelectedIndices[0])
						{
						case 0:
							ctl = new ctlUserConfigurationDefault(this.oConfiguration, this.IsRunningWithMONO, this.isNew);
							((ctlUserConfigurationDefault)ctl).setData(this.userDetails);
							this.userConfigPanel.Controls.Add(ctl);
							break;
						case 1:
							ctl = new ctlUserConfigurationSecurity(this.oConfiguration, this.IsRunningWithMONO, this.isNew);
							((ctlUserConfigurationSecurity)ctl).setData(this.userDetails);
							this.userConfigPanel.Controls.Add(ctl);
							break;
						case 2:
							ctl = new ctlUserConfigurationMapping(this.oConfiguration, this.IsRunningWithMONO, this.isNew);
							((ctlUserConfigurationMapping)ctl).setData(this.userDetails);
							this.userConfigPanel.Controls.Add(ctl);
							break;
						default:
							break;
						}
					}
                if (!this.IsRunningWithMONO)
				    this.oConfiguration.oCulture.TransWindowsControls(ref controls, this.oConfiguration.oCulture.Language);

				}
			catch(Exception ex)
				{
				MessageBox.Show(ex.Message, "User Detail View Error");
				}
			}
		#endregion

		}
	}
