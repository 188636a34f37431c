using System;
using System.Windows.Forms;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// Picks one remote security group from the list it is given.
    /// </summary>
    public class frmUserRemoteGroupSelect : Form
    {
        private UserRemote oRemoteUser;
        private ListView lvGroups = new ListView();
        private Button cmdOK = new Button();
        private Button cmdCancel = new Button();

        public frmUserRemoteGroupSelect(UserRemote RemoteUserClass)
        {
            oRemoteUser = RemoteUserClass;
            lvGroups.View = View.Details;
            lvGroups.FullRowSelect = true;
            lvGroups.MultiSelect = false;
            lvGroups.HideSelection = false;
            lvGroups.Columns.Add("@CODE", 120, HorizontalAlignment.Left);
            lvGroups.Columns.Add("@DESCRIPTION", 220, HorizontalAlignment.Left);
            lvGroups.SetBounds(12, 12, 360, 220);
            lvGroups.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            cmdOK.Tag = "@OK"; cmdOK.Text = "OK";
            cmdCancel.Tag = "@CANCEL"; cmdCancel.Text = "Cancel";
            cmdOK.SetBounds(216, 240, 75, 25);
            cmdCancel.SetBounds(297, 240, 75, 25);
            cmdOK.Anchor = cmdCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            cmdOK.DialogResult = DialogResult.OK;
            cmdCancel.DialogResult = DialogResult.Cancel;
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(384, 275);
            Controls.AddRange(new Control[] { lvGroups, cmdOK, cmdCancel });
            if (oRemoteUser != null && oRemoteUser.icon != null) Icon = oRemoteUser.icon;
        }

        public void refreshRemoteUserGroups(csDtoUserRemoteSecGroupItem[] groups, ref string err)
        {
            lvGroups.Items.Clear();
            if (groups == null) return;
            foreach (csDtoUserRemoteSecGroupItem g in groups)
            {
                ListViewItem item = new ListViewItem(g.Code);
                item.SubItems.Add(g.Description);
                item.Tag = g;
                lvGroups.Items.Add(item);
            }
        }

        public void setSelectedUserGroup(string code)
        {
            foreach (ListViewItem item in lvGroups.Items)
                item.Selected = String.Compare(item.Text, code, true) == 0;
        }

        // the selected group's code, "" when none is selected
        public string getSelectedUserGroup()
        {
            return lvGroups.SelectedItems.Count == 0 ? "" : lvGroups.SelectedItems[0].Text;
        }
    }
}
