using System;
using System.Windows.Forms;
using Agora.Gateway;

namespace Agora.Setup
{
    /// <summary>
    /// Lets the user pick the mapped user from a list of user codes and names.
    /// </summary>
    public class frmUserProfileUserMappingLookup : Form
    {
        private ListView lvUsers = new ListView();
        private Button cmdOK = new Button();
        private Button cmdCancel = new Button();
        private string selected = "";
        private csCulture oCulture;

        public frmUserProfileUserMappingLookup(csCulture oCulture)
        {
            this.oCulture = oCulture;
            lvUsers.View = View.Details;
            lvUsers.FullRowSelect = true;
            lvUsers.MultiSelect = false;
            lvUsers.HideSelection = false;
            lvUsers.Columns.Add("@USER", 150, HorizontalAlignment.Left);
            lvUsers.Columns.Add("@NAME", 200, HorizontalAlignment.Left);
            lvUsers.SetBounds(12, 12, 360, 250);
            lvUsers.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvUsers.DoubleClick += new EventHandler(lvUsers_DoubleClick);
            cmdOK.SetBounds(216, 270, 75, 25);
            cmdCancel.SetBounds(297, 270, 75, 25);
            cmdOK.Anchor = cmdCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            cmdOK.Text = "@OK";
            cmdCancel.Text = "@CANCEL";
            cmdOK.DialogResult = DialogResult.OK;
            cmdCancel.DialogResult = DialogResult.Cancel;
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(384, 305);
            Controls.AddRange(new Control[] { lvUsers, cmdOK, cmdCancel });
            if (oCulture != null)
            {
                foreach (ColumnHeader h in lvUsers.Columns) h.Text = oCulture.TransMesPlus(h.Text);
                cmdOK.Text = oCulture.TransMesPlus(cmdOK.Text);
                cmdCancel.Text = oCulture.TransMesPlus(cmdCancel.Text);
            }
        }

        // the user to select when the list is filled
        public void setSelected(string user)
        {
            selected = user ?? "";
        }

        public void setUserList(string[] users, string[] names)
        {
            lvUsers.Items.Clear();
            if (users == null) return;
            for (int i = 0; i < users.Length; i++)
            {
                ListViewItem item = new ListViewItem(users[i]);
                item.SubItems.Add(names != null && i < names.Length ? names[i] : "");
                lvUsers.Items.Add(item);
                if (String.Compare(users[i], selected, true) == 0) item.Selected = true;
            }
        }

        public string getUser()
        {
            return lvUsers.SelectedItems.Count == 0 ? selected : lvUsers.SelectedItems[0].Text;
        }

        public string getName()
        {
            return lvUsers.SelectedItems.Count == 0 ? "" : lvUsers.SelectedItems[0].SubItems[1].Text;
        }

        private void lvUsers_DoubleClick(object sender, EventArgs e)
        {
            if (lvUsers.SelectedItems.Count == 0) return;
            DialogResult = DialogResult.OK;
        }
    }
}
