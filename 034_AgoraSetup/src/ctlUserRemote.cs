using System;
using System.Windows.Forms;
using Agora.Engine;
using Agora.Setup.UserRemoteWrapper;

namespace Agora.Setup
{
    /// <summary>
    /// Lists the remote security users; the selected user is edited in the property grid.
    /// </summary>
    public class ctlUserRemote : UserControl
    {
        private UserRemote oRemoteUser;
        private bool IsRunningWithMONO;
        private ListView lvUserList = new ListView();
        private PropertyGrid pgUser = new PropertyGrid();
        private TextBox txtNewCode = new TextBox();
        private Button cmdUserAdd = new Button();
        private Button cmdUserSave = new Button();
        private Button cmdUserRemove = new Button();

        public ctlUserRemote(UserRemote RemoteUserClass, bool IsRunningWithMONO)
        {
            oRemoteUser = RemoteUserClass;
            this.IsRunningWithMONO = IsRunningWithMONO;
            lvUserList.View = View.Details;
            lvUserList.FullRowSelect = true;
            lvUserList.MultiSelect = false;
            lvUserList.HideSelection = false;
            lvUserList.Columns.Add("@USER", 150, HorizontalAlignment.Left);
            lvUserList.Columns.Add("@GROUP", 150, HorizontalAlignment.Left);
            lvUserList.SetBounds(8, 8, 320, 250);
            lvUserList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            pgUser.SetBounds(336, 8, 300, 250);
            pgUser.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            pgUser.ToolbarVisible = false;
            txtNewCode.SetBounds(8, 266, 150, 20);
            cmdUserAdd.SetBounds(164, 264, 75, 25);
            cmdUserSave.SetBounds(336, 264, 75, 25);
            cmdUserRemove.SetBounds(245, 264, 75, 25);
            txtNewCode.Anchor = cmdUserAdd.Anchor = cmdUserRemove.Anchor = cmdUserSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            cmdUserAdd.Tag = "@ADD"; cmdUserAdd.Text = "Add";
            cmdUserSave.Tag = "@SAVE"; cmdUserSave.Text = "Save";
            cmdUserRemove.Tag = "@DELETE"; cmdUserRemove.Text = "Delete";
            Size = new System.Drawing.Size(644, 297);
            Dock = DockStyle.Fill;
            Controls.AddRange(new Control[] { lvUserList, pgUser, txtNewCode, cmdUserAdd, cmdUserSave, cmdUserRemove });

            oRemoteUser.userListChanged += new RemoteUserEventHandler(oRemoteUser_userListChanged);
            lvUserList.SelectedIndexChanged += new EventHandler(lvUserList_SelectedIndexChanged);
            cmdUserAdd.Click += new EventHandler(cmdUserAdd_Click);
            cmdUserSave.Click += new EventHandler(cmdUserSave_Click);
            cmdUserRemove.Click += new EventHandler(cmdUserRemove_Click);
            Load += new EventHandler(ctlUserRemote_Load);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                oRemoteUser.userListChanged -= new RemoteUserEventHandler(oRemoteUser_userListChanged);
            base.Dispose(disposing);
        }

        private void ctlUserRemote_Load(object sender, EventArgs e)
        {
            string err = "";
            populateRemoteUserList(ref err);
            showError(err);
        }

        private void populateRemoteUserList(ref string err)
        {
            lvUserList.Items.Clear();
            pgUser.SelectedObjects = null;
            csDtoUserRemoteSecItem[] users = oRemoteUser.getRemoteUserList(ref err);
            if (users == null) return;
            foreach (csDtoUserRemoteSecItem user in users)
            {
                ListViewItem item = new ListViewItem(user.Code);
                item.SubItems.Add(user.GroupCode);
                item.Tag = user;
                lvUserList.Items.Add(item);
            }
        }

        private void showError(string err)
        {
            if (err != "") MessageBox.Show(err, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        private void oRemoteUser_userListChanged(object sender)
        {
            string err = "";
            populateRemoteUserList(ref err);
        }

        private void lvUserList_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lvUserList.SelectedItems.Count == 0) { pgUser.SelectedObjects = null; return; }
            csDtoUserRemoteSecItem user = (csDtoUserRemoteSecItem)lvUserList.SelectedItems[0].Tag;
            pgUser.SelectedObjects = new UserRemoteItemWrapper[] { new UserRemoteItemWrapper(user, oRemoteUser) };
        }

        private void cmdUserAdd_Click(object sender, EventArgs e)
        {
            if (txtNewCode.Text.Trim() == "") return;
            string err = "";
            csDtoUserRemoteSecItem user = new csDtoUserRemoteSecItem();
            user.Code = txtNewCode.Text.Trim();
            oRemoteUser.createRemoteUser(user, ref err);
            showError(err);
            if (err == "") txtNewCode.Text = "";
        }

        private void cmdUserSave_Click(object sender, EventArgs e)
        {
            if (lvUserList.SelectedItems.Count == 0) return;
            string err = "";
            oRemoteUser.modifyRemoteUser((csDtoUserRemoteSecItem)lvUserList.SelectedItems[0].Tag, ref err);
            showError(err);
        }

        private void cmdUserRemove_Click(object sender, EventArgs e)
        {
            if (lvUserList.SelectedItems.Count == 0) return;
            string err = "";
            oRemoteUser.removeRemoteUser(((csDtoUserRemoteSecItem)lvUserList.SelectedItems[0].Tag).Code, ref err);
            showError(err);
        }
    }
}
