/*
 * Debug windows built on one base form: a two-column list of name and value rows. Each subclass
 * fills the list in its constructor, from the system, the document handlers, the stored nodes, the
 * system colours or the alert manager. Two of them, the handler list and the debug modes, show
 * check boxes whose ticks write straight back to the setting behind the row. The rest only read.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Documents.DrillThrough;

namespace Agora.ReportDesk.GUI.Console.Forms.Debug
{
    /// <summary>A list of name and value rows: the plain body of the debug windows.</summary>
    public class frmDebugList : Form
    {
        /// <summary>
        /// Protected so that subclasses can turn on check boxes and hook item events.
        /// </summary>
        protected ListView lvItems;

        public frmDebugList(string title)
        {
            Text = ReportDeskCommon.ReportDeskTitle + " - " + title;
            ClientSize = new Size(480, 320);
            lvItems = new ListView();
            lvItems.Name = "lvItems";
            lvItems.View = View.Details;
            lvItems.FullRowSelect = true;
            lvItems.Dock = DockStyle.Fill;
            lvItems.Columns.Add("", 200);
            lvItems.Columns.Add("", 260);
            Controls.Add(lvItems);
        }

        protected ListViewItem AddRow(string name, object value)
        {
            ListViewItem item = lvItems.Items.Add(name);
            // Convert.ToString turns any value into text and gives an empty string for null, so
            // callers pass numbers, dates and flags as they are.
            item.SubItems.Add(Convert.ToString(value));
            return item;
        }
    }

    /// <summary>The licence, the servers and the sessions of the Report Desk database.</summary>
    public sealed class SystemSettings : frmDebugList
    {
        public SystemSettings() : base("System Settings")
        {
            string licensee, serial;
            DateTime expiry;
            // The licence details come back through out parameters in one call.
            ReportDeskSystem.getExpiryDate(out licensee, out expiry, out serial);
            AddRow("Licensee", licensee);
            AddRow("Expiry", expiry.ToShortDateString());
            AddRow("Serial", serial);
            AddRow("Demo Mode", ReportDeskSystem.isInDemoMode());
            AddRow("Server Time", ReportDeskSystem.getServerTime());
            AddRow("Sessions", ReportDeskSystem.getTotalSessionsRunning());
            foreach (string server in ReportDeskSystem.getServerInformation())
                AddRow("Server", server);
        }
    }

    /// <summary>The drill-through metadata that a node's handler keeps for it.</summary>
    public sealed class frmMetaDataViewer : frmDebugList
    {
        public frmMetaDataViewer(ReportDeskNode node, ReportDeskUser user, ReportDeskBaseDocument document) : base("Meta Data - " + node.Title)
        {
            ReportDeskNodeMetaData meta = document.GetNodesMetaData(node, user);
            AddRow("Version", meta.Version);
            AddRow("Rows", meta.Rows);
            AddRow("Columns", meta.Columns);
            // Every cell of the Rows by Columns grid is visited, and only cells holding an entry
            // get a row, named by position and showing the entry's type; Rows 2 and Columns 3 test
            // six cells.
            for (int r = 0; r < meta.Rows; r++)
            {
                for (int c = 0; c < meta.Columns; c++)
                {
                    ReportDeskMetaEntryBase entry = meta.GetMetaDataAt(r, c);
                    if (entry != null)
                        AddRow("[" + r + "," + c + "]", entry.GetType().Name);
                }
            }
        }
    }

    /// <summary>The document handlers loaded from Documents.xml; ticking one enables it.</summary>
    public sealed class frmDocumentHandlers : frmDebugList
    {
        public frmDocumentHandlers() : base("Document Handlers")
        {
            lvItems.CheckBoxes = true;
            for (int i = 0; i < ReportDeskDocuments.RegisteredDocumentCount; i++)
            {
                ReportDeskBaseDocument doc = ReportDeskDocuments.getDebugRegisteredDocumentAt(i);
                AddRow(doc.DocumentHandlerShortDescription, doc.Category + " " + doc.FileExtensions).Checked = ReportDeskDocuments.IsDocumentHandlerEnabled(i);
            }
            // Hooked only after the rows are ticked, so setting the initial state is not written
            // back. Afterwards a tick enables, and an untick disables, the handler at the row's
            // index, which is the registration index the rows were added in.
            lvItems.ItemChecked += delegate(object sender, ItemCheckedEventArgs e)
            {
                ReportDeskDocuments.SetDocumentHandlerEnabled(e.Item.Index, e.Item.Checked);
            };
        }
    }

    /// <summary>Nodes whose parent is no longer stored.</summary>
    public sealed class frmOrphanNodeSearch : frmDebugList
    {
        public frmOrphanNodeSearch(ReportDeskUser user) : base("Orphan Node Search")
        {
            List<int> categories = new List<int>();
            // The categories of both the internal and the registered handlers are searched, so a
            // parent stored under any of them counts as present.
            for (int i = 0; i < ReportDeskDocuments.InternalDocumentCount; i++)
                categories.Add(ReportDeskDocuments.getInternalDocumentAt(i).Category);
            for (int i = 0; i < ReportDeskDocuments.RegisteredDocumentCount; i++)
                categories.Add(ReportDeskDocuments.getDebugRegisteredDocumentAt(i).Category);
            List<ReportDeskNode> nodes = new List<ReportDeskNode>();
            foreach (int category in categories)
                nodes.AddRange(ReportDeskData.GetAllValidNodes(category, "1=1", user, ReportDeskSecurity.SecurityModes.Read));
            Dictionary<int, bool> ids = new Dictionary<int, bool>();
            foreach (ReportDeskNode node in nodes)
                ids[node.NodeID] = true;
            foreach (ReportDeskNode node in nodes)
            {
                // A parent ID of 0 is the top level and never an orphan; any other parent missing
                // from the collected IDs is listed. For example, node 42 under parent 7 with no
                // node 7 read shows "42 (parent 7)".
                if (node.ParentID != 0 && !ids.ContainsKey(node.ParentID))
                    AddRow(node.Title, node.NodeID + " (parent " + node.ParentID + ")");
            }
        }
    }

    /// <summary>The system colours the forms are drawn with.</summary>
    public sealed class frmColourInfo : frmDebugList
    {
        public frmColourInfo() : base("Colour Info")
        {
            foreach (KnownColor known in Enum.GetValues(typeof(KnownColor)))
            {
                Color colour = Color.FromKnownColor(known);
                // Only system colours are listed, each row painted in its own colour. Rebuilding
                // the colour from its ARGB value drops its known-colour identity, so ToHtml yields
                // the #RRGGBB form rather than a name.
                if (colour.IsSystemColor)
                    AddRow(known.ToString(), ColorTranslator.ToHtml(Color.FromArgb(colour.ToArgb()))).BackColor = colour;
            }
        }
    }

    /// <summary>Switches the SQL debugging of the data layer on or off.</summary>
    public sealed class DebugModes : frmDebugList
    {
        public DebugModes() : base("Debug Modes")
        {
            lvItems.CheckBoxes = true;
            AddRow("SQL Debug Mode (Data)", "").Checked = ReportDeskData.DebugSQLMode;
            AddRow("SQL Debug Mode (System)", "").Checked = ReportDeskSystem.DebugSQLMode;
            // Row 0 is the data layer's flag and any other row the system layer's; the handler is
            // hooked after the initial ticks so they are not written back.
            lvItems.ItemChecked += delegate(object sender, ItemCheckedEventArgs e)
            {
                if (e.Item.Index == 0)
                    ReportDeskData.DebugSQLMode = e.Item.Checked;
                else
                    ReportDeskSystem.DebugSQLMode = e.Item.Checked;
            };
        }
    }

    /// <summary>The stored details of a blob.</summary>
    public sealed class frmBlobViewer : frmDebugList
    {
        public frmBlobViewer(ReportDeskBlob blob, ReportDeskUser user) : base("Blob " + blob.BlobID)
        {
            AddRow("Blob ID", blob.BlobID);
            AddRow("Category", blob.Category);
            AddRow("Media", blob.Media);
            AddRow("File Size", blob.FileSize);
            AddRow("Other", blob.Other);
        }
    }

    /// <summary>The tasks of the alert manager at a server and port.</summary>
    public sealed class frmAlertManagement : frmDebugList
    {
        public frmAlertManagement(string server, int port) : base("Alert Management - " + server + ":" + port)
        {
            Agora.Common.Alert.AlertRequest request = new Agora.Common.Alert.AlertRequest(Agora.Common.Alert.RequestTypes.RequestData);
            request.ComputerName = server;
            request.Port = port;
            // The query sent with the request selects each task's ID and description.
            request.Add("Request Task List Specific", "SELECT TaskID, Description FROM SchedTask");
            string reply = Agora.Common.Alert.Common.SendRequest(request);
            Agora.Engine.csScript script = new Agora.Engine.csScript();
            bool first = true;
            // The reply is read as a run of code and value pairs.
            script.Start(ref reply, ref first);
            string id = "";
            // A TaskID entry is remembered until the next Description entry, which adds a row
            // under it; a Description seen before any TaskID gets an empty name.
            while (!script.EOF())
            {
                if (script.Code == "TaskID")
                    id = Convert.ToString(script.Value);
                else if (script.Code == "Description")
                    AddRow(id, script.Value);
                script.MoveNext();
            }
        }
    }
}

namespace Agora.ReportDesk.GUI.Console.Forms.Debug
{
    /// <summary>The alert menu that a node's handler offers, each entry with the task it makes.</summary>
    public sealed class AlertAutomationTester : frmDebugList
    {
        public AlertAutomationTester(ReportDeskNode node, ReportDeskUser user) : base("Alert Automation - " + node.Title)
        {
            // The handler is chosen by the node's category.
            ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(node.Category);
            AddRow("Alert Integration", doc.GetSupportsAlertIntergration(node, user));
            AddRow("Auto Alert", doc.GetSupportsAlertIntergrationCanAutoAlert(node, user));
            // Without a dynamic menu only the two capability rows are shown.
            if (!doc.GetSupportsAlertIntergrationDynamicMenu(node, user))
                return;
            foreach (Agora.ReportDesk.Documents.Alert.AlertMenuItem item in doc.GetAlertIntergrationDynamicMenu(node, user))
            {
                // Each menu item is handled with fresh default options, as a click would be, and
                // the returned task is described; a null task leaves the value empty.
                Agora.Common.Alert.Tasks.Alert_Task task = doc.HandleAlertIntergrationMenuClick(node, user, item, new Agora.ReportDesk.Documents.Alert.AlertIntergrationOptions());
                AddRow(item.Title, task == null ? "" : task.Description);
            }
        }
    }
}
