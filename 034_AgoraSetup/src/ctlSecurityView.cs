/*
 * Shows the security views from a SecurityViews object in a two-column list, with the code and an
 * "X" where the view is an admin view. A text box with Add and Delete buttons sits below the list.
 * The buttons call the SecurityViews add and delete methods and show any error in a message box.
 * The list is rebuilt at construction and again whenever securityViewListChanged is raised, and
 * the handler is detached on dispose.
 */
using System;
using System.Windows.Forms;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// Lists the security views, with add and delete.
    /// </summary>
    public class ctlSecurityView : UserControl
    {
        private SecurityViews oSecurityView;
        private bool IsRunningWithMONO;
        private ListView lvViewList = new ListView();
        private TextBox txtNewCode = new TextBox();
        private Button cmdViewAdd = new Button();
        private Button cmdViewRemove = new Button();

        public ctlSecurityView(SecurityViews SecurityViewClass, bool IsRunningWithMONO, ref string err)
        {
            oSecurityView = SecurityViewClass;
            this.IsRunningWithMONO = IsRunningWithMONO;
            lvViewList.View = View.Details;
            lvViewList.FullRowSelect = true;
            lvViewList.MultiSelect = false;
            lvViewList.HideSelection = false;
            lvViewList.Columns.Add("@CODE", 200, HorizontalAlignment.Left);
            lvViewList.Columns.Add("@ADMIN", 80, HorizontalAlignment.Left);
            // The list is anchored on all sides so it grows with the control, while the text box
            // and buttons at y 264–266 stay pinned to the bottom left.
            lvViewList.SetBounds(8, 8, 400, 250);
            lvViewList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            txtNewCode.SetBounds(8, 266, 150, 20);
            cmdViewAdd.SetBounds(164, 264, 75, 25);
            cmdViewRemove.SetBounds(245, 264, 75, 25);
            txtNewCode.Anchor = cmdViewAdd.Anchor = cmdViewRemove.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            cmdViewAdd.Tag = "@ADD"; cmdViewAdd.Text = "Add";
            cmdViewRemove.Tag = "@DELETE"; cmdViewRemove.Text = "Delete";
            Size = new System.Drawing.Size(416, 297);
            Dock = DockStyle.Fill;
            Controls.AddRange(new Control[] { lvViewList, txtNewCode, cmdViewAdd, cmdViewRemove });

            // Subscribed before the first fill; any error from that fill comes back to the caller
            // through the constructor's err.
            oSecurityView.securityViewListChanged += new SecurityViewEventHandler(oSecurityView_securityViewListChanged);
            cmdViewAdd.Click += new EventHandler(cmdViewAdd_Click);
            cmdViewRemove.Click += new EventHandler(cmdViewRemove_Click);
            populateViewList(ref err);
        }

        protected override void Dispose(bool disposing)
        {
            // Detaches the handler so the SecurityViews object no longer calls into a disposed
            // control.
            if (disposing)
                oSecurityView.securityViewListChanged -= new SecurityViewEventHandler(oSecurityView_securityViewListChanged);
            base.Dispose(disposing);
        }

        private void populateViewList(ref string err)
        {
            // Cleared first, so a failed fetch (a null array with the message in err) leaves an
            // empty list rather than stale rows.
            lvViewList.Items.Clear();
            csDtoSecurityViewItem[] views = oSecurityView.getSecurityViewList(ref err);
            if (views == null) return;
            foreach (csDtoSecurityViewItem view in views)
            {
                ListViewItem item = new ListViewItem(view.Code);
                item.SubItems.Add(view.IsAdmin ? "X" : "");
                // The DTO is kept in Tag, while deletion uses the item text, which is the view
                // code.
                item.Tag = view;
                lvViewList.Items.Add(item);
            }
        }

        private void showError(string err)
        {
            if (err != "") MessageBox.Show(err, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        private void oSecurityView_securityViewListChanged(object sender)
        {
            // The reload error is dropped here, and the list just stays as populateViewList left
            // it.
            string err = "";
            populateViewList(ref err);
        }

        private void cmdViewAdd_Click(object sender, EventArgs e)
        {
            // A blank or whitespace-only code is ignored without a message; input such as " V1 "
            // is added as "V1".
            if (txtNewCode.Text.Trim() == "") return;
            string err = "";
            csDtoSecurityViewItem view = new csDtoSecurityViewItem();
            view.Code = txtNewCode.Text.Trim();
            oSecurityView.addSecurityItem(ref view, ref err);
            showError(err);
            // The box is cleared only on success, so a rejected code stays for correction; the new
            // row arrives through the change event, not here.
            if (err == "") txtNewCode.Text = "";
        }

        private void cmdViewRemove_Click(object sender, EventArgs e)
        {
            // MultiSelect is off, so at most one row is selected, and that row's code is the one
            // deleted.
            if (lvViewList.SelectedItems.Count == 0) return;
            string err = "";
            oSecurityView.deleteSecurityItem(lvViewList.SelectedItems[0].Text, ref err);
            showError(err);
        }
    }
}
