/*
 * Dialog, built entirely in code, that shows each entry of a BirtLinkedReportsStorage as one row:
 * the report name, the linked node ID, and whether the link is valid. Fill rebuilds the rows from
 * the storage. The Select button opens the repository browser for the selected row and writes the
 * chosen node into the storage entry at that index before refilling. OK and Cancel only set the
 * DialogResult.
 */
using System;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Browsing;

namespace Agora.ReportDesk.Documents.Birt.Forms
{
    /// <summary>
    /// Lists the reports that a BIRT report links to and lets the user point each one at a BIRT
    /// report in the repository; OK keeps the new links.
    /// </summary>
    public class frmLinkManagement : Form
    {
        private BirtLinkedReportsStorage _links;
        private ReportDeskUser _user;
        private ListView lvLinks;
        private Button cmdSelect;
        private Button cmdOK;
        private Button cmdCancel;

        public frmLinkManagement(BirtLinkedReportsStorage links, ReportDeskNode reportNode, ReportDeskUser user)
        {
            _links = links;
            _user = user;
            Text = "Linked Reports - " + reportNode.Title;
            ClientSize = new System.Drawing.Size(460, 260);
            lvLinks = new ListView();
            lvLinks.Name = "lvLinks";
            lvLinks.View = View.Details;
            lvLinks.FullRowSelect = true;
            lvLinks.MultiSelect = false;
            lvLinks.Columns.Add("Report", 220);
            lvLinks.Columns.Add("Linked Node", 100);
            lvLinks.Columns.Add("Valid", 80);
            lvLinks.SetBounds(10, 10, 440, 205);
            cmdSelect = new Button();
            cmdSelect.Text = "Select...";
            cmdSelect.SetBounds(10, 225, 75, 23);
            cmdOK = new Button();
            cmdOK.Text = "OK";
            cmdOK.DialogResult = DialogResult.OK;
            cmdOK.SetBounds(294, 225, 75, 23);
            cmdCancel = new Button();
            cmdCancel.Text = "Cancel";
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.SetBounds(375, 225, 75, 23);
            Controls.AddRange(new Control[] { lvLinks, cmdSelect, cmdOK, cmdCancel });
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            cmdSelect.Click += cmdSelect_Click;
            // The list is filled once at construction and again after every successful selection.
            Fill();
        }

        private void Fill()
        {
            // Rows are cleared and re-added in storage order, so a row's index equals its storage
            // index, which cmdSelect_Click relies on.
            lvLinks.Items.Clear();
            for (int i = 0; i < _links.Count; i++)
            {
                ListViewItem item = lvLinks.Items.Add(_links[i].ReportName);
                item.SubItems.Add(_links[i].LinkedNodeID.ToString());
                item.SubItems.Add(_links[i].IsLinkValid ? "Yes" : "No");
            }
        }

        private void cmdSelect_Click(object sender, EventArgs e)
        {
            // With no row selected the button does nothing.
            if (lvLinks.SelectedIndices.Count == 0)
                return;
            int index = lvLinks.SelectedIndices[0];
            // Browsing is limited to the BIRT document category.
            int nodeID = ReportDeskBrowser.BrowseForItem(_links[index].ReportName, new int[] { BirtDocumentHandler.Category }, 0, _user);
            // A result of zero or less means no node was chosen, and the link is left unchanged.
            if (nodeID <= 0)
                return;
            _links[index].LinkedNodeID = nodeID;
            // Any node picked from the browser marks the link valid.
            _links[index].IsLinkValid = true;
            Fill();
        }
    }
}
