/*
 * Shows remote user groups from a UserRemote object in a two-column list view and lets the user
 * add, edit and delete them through buttons, a context menu or a double-click. The constructor
 * wires every handler and the UserRemote userGroupListChanged event, and Dispose detaches them
 * again. Add and edit open frmUserRemoteGroupEdit, translate it and, on OK, pass its data to the
 * UserRemote create or modify call; delete passes the selected group's code. After a successful
 * change, and whenever the list-changed event fires, populateRemoteGroupList refetches the groups
 * and redraws the rows, each row's Tag holding its group item.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Agora.Engine;
using Agora.CommonUI;

namespace Agora.Setup
{
  public class ctlUserRemoteGroup : System.Windows.Forms.UserControl
  {
    #region<Constructor>
    public ctlUserRemoteGroup(UserRemote RemoteUserClass)
		{
      InitializeComponent();

			oRemoteUser=RemoteUserClass;
			// Lets changes made through the same UserRemote elsewhere redraw this list.
			oRemoteUser.userGroupListChanged += new RemoteUserEventHandler(oRemoteUser_userGroupListChanged);

			Load +=new EventHandler(frmUserRemote_Load);
			cmdUserAdd.Click += new EventHandler(cmdUserAdd_Click);
			cmdUserEdit.Click += new EventHandler(cmdUserEdit_Click);
			cmdUserDelete.Click += new  EventHandler (cmdUserRemove_Click);
			lvUserList.DoubleClick +=new EventHandler(cmdUserEdit_Click);
			
      // Both keys are translated in one call and read back by position, so the Add order matters:
      // index 0 is the group name caption, index 1 the description.
      csDtoTranslateList oList=new csDtoTranslateList();
      oList.Add("@USER_GROUP");
      oList.Add("@DESCRIPTION");
      oRemoteUser.oCulture.TransKeysGet(ref oList);

      colUserGroupDesc.Text=oRemoteUser.oCulture.TransMesPlus(oList.Item[1].Description);
      colUserGroupName.Text=oRemoteUser.oCulture.TransMesPlus(oList.Item[0].Description);
      
      this.Dock=System.Windows.Forms.DockStyle.Fill;
      this.lblLoading.Visible=false;
		}
    #endregion


		#region<Dispose>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Removing with a new delegate works because delegate equality compares target and
				// method; left attached, the UserRemote would keep calling this disposed control.
				oRemoteUser.userGroupListChanged -= new RemoteUserEventHandler(oRemoteUser_userGroupListChanged);
				Load -=new EventHandler(frmUserRemote_Load);
				cmdUserAdd.Click -= new EventHandler(cmdUserAdd_Click);
				cmdUserEdit.Click -= new EventHandler(cmdUserEdit_Click);
				cmdUserDelete.Click -= new  EventHandler (cmdUserRemove_Click);
				lvUserList.DoubleClick -=new EventHandler(cmdUserEdit_Click);

				if(components != null)
				{
					components.Dispose();
				}
			}
	    base.Dispose( disposing );
		}
		#endregion
		
		#region<Form Events>
		private void frmUserRemote_Load(object sender, System.EventArgs e)
		{
			string err="";			
			if (err != "" )
			{
				MessageBox.Show(err, oRemoteUser.oCulture.TransMesPlus("@ERROR"));
			}

			oRemoteUser.getRemoteGroupList(ref err);
			populateRemoteGroupList(lvUserList, ref err);
            // The context menu is filled only here on Load; running this again would add a second
            // set of items.
            buildMenu(menuList);
		}
		#endregion

		#region<Windows Generated Code>
		private void InitializeComponent()
		{
			this.lvUserList = new System.Windows.Forms.ListView();
			this.colUserGroupName = new System.Windows.Forms.ColumnHeader();
			this.colUserGroupDesc = new System.Windows.Forms.ColumnHeader();
			this.menuList = new System.Windows.Forms.ContextMenu();
			this.cmdUserDelete = new System.Windows.Forms.Button();
			this.cmdUserEdit = new System.Windows.Forms.Button();
			this.cmdUserAdd = new System.Windows.Forms.Button();
			this.lblLoading = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// lvUserList
			// 
			this.lvUserList.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lvUserList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colUserGroupName,
            this.colUserGroupDesc});
			this.lvUserList.ContextMenu = this.menuList;
			this.lvUserList.Location = new System.Drawing.Point(0, 0);
			this.lvUserList.Name = "lvUserList";
			this.lvUserList.Size = new System.Drawing.Size(288, 254);
			this.lvUserList.TabIndex = 1;
			this.lvUserList.UseCompatibleStateImageBehavior = false;
			this.lvUserList.View = System.Windows.Forms.View.Details;
			// 
			// colUserGroupName
			// 
			this.colUserGroupName.Text = "colUserName";
			this.colUserGroupName.Width = 101;
			// 
			// colUserGroupDesc
			// 
			this.colUserGroupDesc.Text = "colUserGroupDesc";
			this.colUserGroupDesc.Width = 134;
			// 
			// cmdUserDelete
			// 
			this.cmdUserDelete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.cmdUserDelete.Location = new System.Drawing.Point(165, 260);
			this.cmdUserDelete.Name = "cmdUserDelete";
			this.cmdUserDelete.Size = new System.Drawing.Size(75, 25);
			this.cmdUserDelete.TabIndex = 9;
			this.cmdUserDelete.Tag = "@DELETE";
			this.cmdUserDelete.Text = "cmdDelete";
			// 
			// cmdUserEdit
			// 
			this.cmdUserEdit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.cmdUserEdit.Location = new System.Drawing.Point(84, 260);
			this.cmdUserEdit.Name = "cmdUserEdit";
			this.cmdUserEdit.Size = new System.Drawing.Size(75, 25);
			this.cmdUserEdit.TabIndex = 8;
			this.cmdUserEdit.Tag = "@EDIT";
			this.cmdUserEdit.Text = "cmdEdit";
			// 
			// cmdUserAdd
			// 
			this.cmdUserAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.cmdUserAdd.Location = new System.Drawing.Point(3, 260);
			this.cmdUserAdd.Name = "cmdUserAdd";
			this.cmdUserAdd.Size = new System.Drawing.Size(75, 25);
			this.cmdUserAdd.TabIndex = 7;
			this.cmdUserAdd.Tag = "@ADD";
			this.cmdUserAdd.Text = "cmdAdd";
			// 
			// lblLoading
			// 
			this.lblLoading.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.lblLoading.AutoSize = true;
			this.lblLoading.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblLoading.Location = new System.Drawing.Point(80, 104);
			this.lblLoading.Name = "lblLoading";
			this.lblLoading.Size = new System.Drawing.Size(89, 20);
			this.lblLoading.TabIndex = 10;
			this.lblLoading.Text = "LOADING";
			this.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// ctlUserRemoteGroup
			// 
			this.AutoScroll = true;
			this.AutoScrollMinSize = new System.Drawing.Size(250, 200);
			this.Controls.Add(this.lblLoading);
			this.Controls.Add(this.cmdUserDelete);
			this.Controls.Add(this.cmdUserEdit);
			this.Controls.Add(this.cmdUserAdd);
			this.Controls.Add(this.lvUserList);
			this.Name = "ctlUserRemoteGroup";
			this.Size = new System.Drawing.Size(288, 288);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
    #endregion

		#region<Misc>
		/// <summary>
		/// Each menu item reuses a button handler, so menu and buttons act the same.
		/// </summary>
		private void buildMenu(ContextMenu m)
		{
			MenuItem mi;
			
			mi = new MenuItem(oRemoteUser.oCulture.TransMesPlus("@ADD"));
			mi.Click += new EventHandler(cmdUserAdd_Click);
			m.MenuItems.Add(mi);
			mi = new MenuItem(oRemoteUser.oCulture.TransMesPlus("@EDIT"));
			mi.Click += new EventHandler(cmdUserEdit_Click);
			m.MenuItems.Add(mi);
			mi = new MenuItem(oRemoteUser.oCulture.TransMesPlus("@DELETE"));
			mi.Click += new EventHandler(cmdUserRemove_Click);
			m.MenuItems.Add(mi);
		}
		/// <summary>
		/// The list is cleared first, so on any error the view is left empty; an engine error is
		/// replaced by a translated message, while an exception's text is appended to err.
		/// </summary>
		private void populateRemoteGroupList(ListView lv,ref string err)
		{
			err="";

			try
			{
				lv.Items.Clear();
				csDtoUserRemoteSecGroupItem[] items=oRemoteUser.getRemoteGroupList(ref err);
				if(err != "") 
				{
					err = oRemoteUser.oCulture.TransMes( "@DRE_T_TARGERR",
					"@USER_REMOTE_S","","","");
					return ;
				}
				for(int i=0;i < items.Length ;i++) 
				{
						ListViewItem lvItem=lv.Items.Add(items[i].Code);
						lvItem.SubItems.Add(items[i].Description);
						// Edit and delete read this stored item back instead of looking the group
						// up again.
						lvItem.Tag = items[i] ;
				}
			}
			catch(Exception x)
			{
				err=err+ x.Message;
			}
		}
		#endregion

		#region<Event Handlers>
		private void oRemoteUser_userGroupListChanged(object sender)
		{
			string err="";

			populateRemoteGroupList(lvUserList, ref err);
			this.lblLoading.Visible=false;
		}
		private void cmdUserAdd_Click(object sender, EventArgs e)
		{
			string err="";

			
			frmUserRemoteGroupEdit dlg =new frmUserRemoteGroupEdit(this.oRemoteUser);
			Form frm = dlg;

			// Dialog is translated before showing; the add path reports create errors and ignores
			// refresh errors.
			oRemoteUser.oCulture.TransWindowsForm( ref frm, csEngineConstants.LS_LANGUAGE.LS_LNG_DOWNLOAD);
			dlg.Icon=oRemoteUser.icon;
			dlg.ShowDialog();
			if (dlg.DialogResult == DialogResult.OK)
			{
				oRemoteUser.createRemoteUserGroup(dlg.getData(),ref err);
				if(err != "") 
				{
					MessageBox.Show( err, "Add User Error" );
				}
				else
				{
					populateRemoteGroupList(lvUserList, ref err);
				}
			}
			// Disposed explicitly because a form shown with ShowDialog is not disposed when it
			// closes.
			dlg.Dispose();
		}
		private void cmdUserEdit_Click(object sender, EventArgs e)
		{
			string err="";
			
			// Edit and delete act only when exactly one row is selected; zero or several return
			// silently.
			if (lvUserList.SelectedItems.Count == 0) 
			{
				return ;
			}
			
			if (lvUserList.SelectedItems.Count > 1 )
			{ 
				return;
			}
			
			
			
			frmUserRemoteGroupEdit dlg =new frmUserRemoteGroupEdit(this.oRemoteUser);

			// The dialog is filled from the selected row's stored item before it is translated and
			// shown.
			dlg.setData((csDtoUserRemoteSecGroupItem) lvUserList.SelectedItems[0].Tag);
			dlg.Icon=oRemoteUser.icon;
			Form frm = dlg;
			oRemoteUser.oCulture.TransWindowsForm( ref frm, csEngineConstants.LS_LANGUAGE.LS_LNG_DOWNLOAD);
			dlg.ShowDialog();
			if (dlg.DialogResult == DialogResult.OK)
			{
				
				oRemoteUser.modifyRemoteUserGroup(dlg.getData(),ref err);
				
				if(err != "") 
				{
					MessageBox.Show( err, "Update User Error" );
					// Returning skips the refresh, so after a failed update the old rows stay
					// shown.
					return;
				}
				
				populateRemoteGroupList(lvUserList, ref err);
				if(err != "" )
				{
					MessageBox.Show( err, "Refresh User List Error");
				}
			}
			
		}
		private void cmdUserRemove_Click(object sender, EventArgs e)
		{
			string err="";
			if (lvUserList.SelectedItems.Count == 0) 
			{
				return ;
			}
			if (lvUserList.SelectedItems.Count > 1 ) 
			{ 
				return;
			}

			
			// The group is removed by the code held in the selected row's stored item.
			oRemoteUser.removeRemoteGroup(((csDtoUserRemoteSecGroupItem)lvUserList.SelectedItems[0].Tag).Code,ref err);
			if(err != "") 
			{
				MessageBox.Show( err, "Update User Error" );
				return;
			}
			
			populateRemoteGroupList(lvUserList, ref err);
			
			if(err != "" )
			{
				MessageBox.Show( err, "Refresh Remote User List Error");
			}
		}
		#endregion

    private ListView lvUserList;
    private ColumnHeader colUserGroupName;
    private ColumnHeader colUserGroupDesc;

    private System.ComponentModel.Container components = null;
    private Button cmdUserDelete;
    private Button cmdUserEdit;
    private Button cmdUserAdd;
    private ContextMenu menuList;
    private Label lblLoading;


    /// <summary>
    /// Supplies the group data, the translation object oCulture and the dialog icon, and raises the
    /// list-changed event this control listens to.
    /// </summary>
    UserRemote	oRemoteUser;

 	}
}
