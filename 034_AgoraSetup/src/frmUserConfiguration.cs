/*
 * Lists the users held by a UserConfiguration object in a details list view and lets the operator
 * add, edit or delete them. The list is rebuilt only by loadUserListView, which runs on Load and
 * whenever the configuration object raises userListChanged; the Add, Edit and Delete buttons never
 * touch the list view themselves. Each row's Tag carries the user's DTO, which Edit hands to the
 * edit dialog and Delete uses for the user's code. Calls into the configuration report failure
 * through a ref err string, where an empty string means success and any other text is shown in a
 * message box.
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
public class frmUserConfiguration : System.Windows.Forms.Form
	{

	#region private vars
	private System.Windows.Forms.ListView lvUserList;
	private System.Windows.Forms.ColumnHeader colUserCode;
	private System.Windows.Forms.ColumnHeader colUserDesc;
	private System.Windows.Forms.ColumnHeader colUserProfile;
	private System.Windows.Forms.Button cmdAdd;
	private System.Windows.Forms.Button cmdEdit;
	private System.Windows.Forms.Button cmdDelete;
	private System.Windows.Forms.Button cmdCancel;
	private System.ComponentModel.Container components;

    /// <summary>
    /// Supplies the user list, the form icon, the culture translator and the userListChanged event,
    /// and is passed on to the edit dialogs.
    /// </summary>
    private UserConfiguration oConfiguration;
    /// <summary>
    /// When true, culture translation is skipped and fixed English column captions are used
    /// instead.
    /// </summary>
    private bool IsRunningWithMONO;
	#endregion

		#region Windows Form Designer generated code

		private void InitializeComponent()
			{
			this.lvUserList = new System.Windows.Forms.ListView();
			this.colUserCode = new System.Windows.Forms.ColumnHeader();
			this.colUserDesc = new System.Windows.Forms.ColumnHeader();
			this.colUserProfile = new System.Windows.Forms.ColumnHeader();
			this.cmdAdd = new System.Windows.Forms.Button();
			this.cmdEdit = new System.Windows.Forms.Button();
			this.cmdDelete = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lvUserList
			// 
			this.lvUserList.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.lvUserList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						 this.colUserCode,
																						 this.colUserDesc,
																						 this.colUserProfile});
			this.lvUserList.Location = new System.Drawing.Point(0, 0);
			this.lvUserList.Name = "lvUserList";
			this.lvUserList.Size = new System.Drawing.Size(412, 267);
			this.lvUserList.TabIndex = 0;
			this.lvUserList.UseCompatibleStateImageBehavior = false;
			this.lvUserList.View = System.Windows.Forms.View.Details;
			// 
			// colUserCode
			// 
			this.colUserCode.Text = "Code";
			this.colUserCode.Width = 75;
			// 
			// colUserDesc
			// 
			this.colUserDesc.Text = "Description";
			this.colUserDesc.Width = 78;
			// 
			// colUserProfile
			// 
			this.colUserProfile.Text = "Profile";
			this.colUserProfile.Width = 96;
			// 
			// cmdAdd
			// 
			this.cmdAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.cmdAdd.Location = new System.Drawing.Point(0, 272);
			this.cmdAdd.Name = "cmdAdd";
			this.cmdAdd.Size = new System.Drawing.Size(75, 21);
			this.cmdAdd.TabIndex = 1;
			this.cmdAdd.Tag = "@ADD";
			this.cmdAdd.Text = "cmdAdd";
			// 
			// cmdEdit
			// 
			this.cmdEdit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.cmdEdit.Location = new System.Drawing.Point(81, 272);
			this.cmdEdit.Name = "cmdEdit";
			this.cmdEdit.Size = new System.Drawing.Size(75, 21);
			this.cmdEdit.TabIndex = 2;
			this.cmdEdit.Tag = "@EDIT";
			this.cmdEdit.Text = "cmdEdit";
			// 
			// cmdDelete
			// 
			this.cmdDelete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.cmdDelete.Location = new System.Drawing.Point(161, 272);
			this.cmdDelete.Name = "cmdDelete";
			this.cmdDelete.Size = new System.Drawing.Size(75, 21);
			this.cmdDelete.TabIndex = 3;
			this.cmdDelete.Tag = "@DELETE";
			this.cmdDelete.Text = "cmdDelete";
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(323, 272);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 21);
			this.cmdCancel.TabIndex = 7;
			this.cmdCancel.Tag = "@CLOSE";
			this.cmdCancel.Text = "cmdCclose";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// frmUserConfiguration
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
			this.ClientSize = new System.Drawing.Size(410, 293);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdDelete);
			this.Controls.Add(this.cmdEdit);
			this.Controls.Add(this.cmdAdd);
			this.Controls.Add(this.lvUserList);
			this.Name = "frmUserConfiguration";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "frmUserConfiguration";
			this.ResumeLayout(false);

			}
		#endregion

		#region constructor/ destructor, properties and overrides
		/// <summary>
		/// InitializeComponent must run first because the handlers wired below attach to controls
		/// it creates; the column captions set here replace the designer's "Code", "Description"
		/// and "Profile".
		/// </summary>
		public frmUserConfiguration(UserConfiguration ConfigurationClass, bool IsRunningWithMONO)
			{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			this.oConfiguration = ConfigurationClass;
			this.Icon = oConfiguration.icon;
            this.IsRunningWithMONO = IsRunningWithMONO;
			this.oConfiguration.userListChanged += new UserConfigurationEventHandler(this.oConfiguration_userListChanged);
			this.Load += new EventHandler(this.frmUserConfiguration_Load);
			this.lvUserList.SelectedIndexChanged+=new EventHandler(this.lvUserList_SelectedIndexChanged);
			this.cmdEdit.Click+=new EventHandler(this.cmdEdit_Click);
			this.cmdAdd.Click+=new EventHandler(this.cmdAdd_Click);
			this.cmdDelete.Click+=new EventHandler(this.cmdDelete_Click);
            if (this.IsRunningWithMONO)
            {
                this.colUserCode.Text = "User";
                this.colUserDesc.Text = "Description";
                this.colUserProfile.Text = "User Profile";
            }
            else
            {
                this.colUserCode.Text = this.oConfiguration.oCulture.TransMesPlus("@USER");
                this.colUserDesc.Text = this.oConfiguration.oCulture.TransMesPlus("@DESCRIPTION");
                this.colUserProfile.Text = this.oConfiguration.oCulture.TransMesPlus("@USER_PROFILE");
            }
			}
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
			{
			// Detaching from oConfiguration's event stops a later userListChanged from reaching
			// this disposed form and reloading its list view.
			if( disposing )
				{
					this.oConfiguration.userListChanged-=new UserConfigurationEventHandler(this.oConfiguration_userListChanged);
					this.Load-=new EventHandler(this.frmUserConfiguration_Load);
					this.lvUserList.SelectedIndexChanged-=new EventHandler(this.lvUserList_SelectedIndexChanged);
					this.cmdEdit.Click-=new EventHandler(this.cmdEdit_Click);

				if (components != null) 
					{
					components.Dispose();
					}
				}
			base.Dispose( disposing );
			}
		#endregion


		#region form event handlers
		/// <summary>
		/// Any failure reported through err is turned into an exception so that both kinds of error
		/// end in the same message box.
		/// </summary>
		private void frmUserConfiguration_Load(object sender, EventArgs e)
			{
			string err="";
			try
				{
				this.loadUserListView(this.lvUserList,ref err);
				if (err != "") {throw new Exception(err);}
				}
			catch(Exception ex)
				{
				MessageBox.Show(ex.Message);
				}

			}

		/// <summary>
		/// Clearing first keeps a reload from duplicating rows; a failure part-way leaves the rows
		/// added so far, and the exception text is returned through err instead of thrown.
		/// </summary>
		private void loadUserListView(ListView lv,ref string err)
			{
			err="";
			try
				{
				lv.Items.Clear();
				csDtoUserAdminItem[] userList = this.oConfiguration.getUserListAdmin(ref err);
				if (err!="") {throw new Exception(err);}
				for (int i=0;i<userList.Length; i++)
					{
					// The item text holds the code, and the subitems fill the Description and
					// Profile columns. Each row's Tag keeps the whole DTO for Edit and Delete.
					ListViewItem lvi = lv.Items.Add(userList[i].Code);
					lvi.SubItems.Add(userList[i].Description);
					lvi.SubItems.Add(userList[i].Profile.Code);
					lvi.Tag = userList[i];
					}
				}
			catch(Exception ex)
				{
				err=ex.Message;
				}
			}

		/// <summary>
		/// Runs the same reload as Load, so the list follows every change the configuration object
		/// announces.
		/// </summary>
		private void oConfiguration_userListChanged(object sender)
			{
			string err="";
			try
				{
				this.loadUserListView(this.lvUserList,ref err);
				if (err != "") {throw new Exception(err);}
				}
			catch(Exception ex)
				{
				MessageBox.Show(ex.Message);
				}
			}

		private void lvUserList_SelectedIndexChanged(object sender, EventArgs e)
			{
			}

		private void cmdEdit_Click(object sender, EventArgs e)
			{
			string err="";
			// Edit acts only when exactly one row is selected; with none or several it returns
			// silently.
			if (this.lvUserList.SelectedItems.Count <= 0) 
				{
				return;
				}
			if (this.lvUserList.SelectedItems.Count > 1) 
				{
				return;
				}
			if (this.lvUserList.SelectedItems.Count == 1)
				{
				//edit the selected user
				frmUserConfigurationEditUserEvo1 frmEditUser = new frmUserConfigurationEditUserEvo1(this.oConfiguration, this.IsRunningWithMONO);
				// The cast relies on loadUserListView having stored the user's DTO in the row's
				// Tag.
				frmEditUser.setUserDetails((csDtoUserAdminItem) this.lvUserList.SelectedItems[0].Tag);
                
                // Translation is done before ShowDialog so the captions are already in place when
                // the dialog appears.
                if (!this.IsRunningWithMONO)
                {
                    Form frmToTranslate = frmEditUser;
                    this.oConfiguration.oCulture.TransWindowsForm(ref frmToTranslate,csEngineConstants.LS_LANGUAGE.TRANSLATION_LANGUAGE);
                }

                frmEditUser.ShowDialog();
				// Only an OK result is saved; the list view refresh comes from the userListChanged
				// event, not from here.
				if (frmEditUser.DialogResult == DialogResult.OK)
					{
					this.oConfiguration.setUserDetails(frmEditUser.getUserDetails(),ref err);
					if (err != "") 
						{
						MessageBox.Show(err,"Edit User Error");
						}
					}
				}
			}

		private void cmdAdd_Click(object sender, EventArgs e)
			{
			string err="";
			// Unlike Edit, no user details are passed in before the dialog is shown.
			frmUserConfigurationEditUserEvo1 frmAddUser = new frmUserConfigurationEditUserEvo1(this.oConfiguration, this.IsRunningWithMONO);
            
            if (!this.IsRunningWithMONO)
            {
                Form frmToTranslate = frmAddUser;
                this.oConfiguration.oCulture.TransWindowsForm(ref frmToTranslate,csEngineConstants.LS_LANGUAGE.TRANSLATION_LANGUAGE);
            }

            frmAddUser.ShowDialog();
            
			if (frmAddUser.DialogResult == DialogResult.OK)
				{
				// The err returned here is shown, as in Edit and Delete.
				this.oConfiguration.addUser(frmAddUser.getUserDetails(),ref err);
				if (err != "") 
					{
					MessageBox.Show(err,"Add User Error");
					}
				}
			}

		private void cmdDelete_Click(object sender, EventArgs e)
			{
			string err="";
			// Delete follows the same single-selection rule, passes only the code taken from the
			// row's DTO, and asks for no confirmation.
			if (this.lvUserList.SelectedItems.Count <= 0) 
				{
				return;
				}
			if (this.lvUserList.SelectedItems.Count > 1) 
				{
				return;
				}
			if (this.lvUserList.SelectedItems.Count == 1)
				{
				//delete the selected user
				this.oConfiguration.removeUser(((csDtoUserAdminItem)this.lvUserList.SelectedItems[0].Tag).Code,ref err);
				if (err != "") 
					{
					MessageBox.Show(err,"Remove User Error");
					}
				}
			}

		/// <summary>
		/// Close is followed by Dispose, which runs the override above and detaches the event
		/// handlers.
		/// </summary>
		private void cmdCancel_Click(object sender, EventArgs e)
			{
			this.Close();
			this.Dispose();
			}
		#endregion
		}

}
