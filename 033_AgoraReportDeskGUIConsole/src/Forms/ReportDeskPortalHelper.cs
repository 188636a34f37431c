/*
 * Shows, for copying, the portal address of a node in a small read-only dialog, and refuses to
 * open at all when the portal settings have the portal switched off.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.GUI.Console.Settings;

namespace Agora.ReportDesk.GUI.Console.Forms
{
    /// <summary>
    /// The address at which the portal (from the portal settings) shows the selected node, to copy.
    /// </summary>
    public sealed class ReportDeskPortalHelper : Form
    {
        private TextBox txtLink;

        public ReportDeskPortalHelper(ReportDeskPortalSettings settings, ReportDeskNode node, ReportDeskBaseDocument document, ReportDeskUser user, Agora.Gateway.csCulture culture)
        {
            // The constructor throws before any control is made, so a caller must be ready for the
            // exception instead of a dialog.
            if (!settings.PortalEnabled)
                throw new Exception(culture.TransMes("@PORTAL") + ": " + culture.TransMes("@DISABLED"));
            Text = ReportDeskCommon.ReportDeskTitle + " - " + node.Title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(460, 70);
            txtLink = new TextBox();
            txtLink.Name = "txtLink";
            txtLink.ReadOnly = true;
            // The node is named by its ID in the DisplayID query parameter: a portal location L
            // and node 42 give L?DisplayID=42.
            txtLink.Text = settings.PortalLocation + "?DisplayID=" + node.NodeID;
            txtLink.SetBounds(10, 10, 440, 20);
            Button cmdCopy = new Button();
            cmdCopy.Text = "Copy";
            cmdCopy.SetBounds(294, 40, 75, 23);
            // Copy keeps the dialog open; only OK closes it.
            cmdCopy.Click += delegate { Clipboard.SetText(txtLink.Text); };
            Button cmdClose = new Button();
            cmdClose.Text = culture.TransMes("@OK&");
            cmdClose.DialogResult = DialogResult.OK;
            cmdClose.SetBounds(375, 40, 75, 23);
            Controls.AddRange(new Control[] { txtLink, cmdCopy, cmdClose });
            AcceptButton = cmdClose;
        }
    }
}
