/*
 * Builds a selectable tree of report-catalog folders and reports. ReportingStructureMode flags
 * pick which report kinds are listed and selectable, and the two folder flags limit which root
 * folders appear. ReportBrowserDocumentBase holds these modes, maps a report to its kind flag, and
 * decides whether each root folder is listed and each report is selectable. ReportBrowser.Reload
 * walks the connection's folders recursively and tags every node with NodeData, which selection
 * and lookup later read back. The modes are applied only while nodes are built, so they must be
 * set before Reload takes effect. ReportForm hosts a browser in an OK/Cancel dialog and exposes
 * its selected reports.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Torvodex.ListControls;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.Reporting.Controls
{
    /// <summary>What a report browser shows (and lets select) of the repository.</summary>
    [Flags]
    public enum ReportingStructureMode
    {
        None = 0,
        Reports = 0x1,
        Links = 0x2,
        Snapshots = 0x4,
        ReportTemplates = 0x8,
        PersonalFolder = 0x10,
        ProjectFolder = 0x20,
        /// <summary>
        /// Report is an alias with the same value as Reports, so both names test the same bit.
        /// </summary>
        Report = Reports,
        /// <summary>
        /// SingleReport is not a report kind; IsSelectable reads it as a switch.
        /// </summary>
        SingleReport = 0x40,
        RsmReport = 0x80,
        RsmStyle = 0x100,
        RsmTemplate = 0x200
    }

    /// <summary>The folders and reports a report browser lists, as the nodes of its document.</summary>
    public class ReportBrowserDocumentBase
    {
        /// <summary>What a node stands for: a folder or a report of a kind.</summary>
        public class NodeData
        {
            public NodeData(IFolder folder, IReportBase report, ReportingStructureMode itemType)
            {
                Folder = folder;
                Report = report;
                ItemType = itemType;
            }

            public IFolder Folder { get; private set; }
            public IReportBase Report { get; private set; }
            public ReportingStructureMode ItemType { get; private set; }
        }

        private readonly ListDocTree document = new ListDocTree();
        /// <summary>
        /// Null means "same as StructureMode", so the selectable kinds follow the listed kinds
        /// until set explicitly.
        /// </summary>
        private ReportingStructureMode? selectionStructureMode;

        public ReportBrowserDocumentBase()
        {
            StructureMode = ReportingStructureMode.Reports;
        }

        /// <summary>The kinds of report listed; PersonalFolder/ProjectFolder limit the root folders to those.</summary>
        public ReportingStructureMode StructureMode { get; set; }

        /// <summary>
        /// The kinds of report that can be selected (the listed ones where not set); SingleReport lets
        /// one listed report be selected.
        /// </summary>
        public ReportingStructureMode SelectionStructureMode
        {
            get { return selectionStructureMode ?? StructureMode; }
            set { selectionStructureMode = value; }
        }

        /// <summary>The flag of a report's kind.</summary>
        public static ReportingStructureMode KindOf(IReportBase report)
        {
            // Any type other than Template, Link, ReportLibraryLink or Snapshot counts as an
            // ordinary report.
            switch (report.Type)
            {
                case ReportType.Template:
                    return ReportingStructureMode.ReportTemplates;
                case ReportType.Link:
                case ReportType.ReportLibraryLink:
                    return ReportingStructureMode.Links;
                case ReportType.Snapshot:
                    return ReportingStructureMode.Snapshots;
                default:
                    return ReportingStructureMode.Reports;
            }
        }

        /// <summary>Whether a root folder is listed (PersonalFolder: the user's own, ProjectFolder: the others).</summary>
        public bool Lists(IFolder rootFolder)
        {
            // Example: with StructureMode Reports|PersonalFolder, a MyReports root yields
            // PersonalFolder & PersonalFolder, so it is listed; any other root yields
            // ProjectFolder & PersonalFolder = 0, so it is hidden. With both folder flags set, or
            // neither, every root is listed.
            ReportingStructureMode folders = StructureMode & (ReportingStructureMode.PersonalFolder | ReportingStructureMode.ProjectFolder);
            if (folders == ReportingStructureMode.None)
            {
                return true;
            }
            return (folders & (rootFolder.FolderType == FolderTypeEnum.MyReports
                ? ReportingStructureMode.PersonalFolder : ReportingStructureMode.ProjectFolder)) != 0;
        }

        /// <summary>Whether a listed report can be selected.</summary>
        public bool IsSelectable(ReportingStructureMode kind)
        {
            // Example: with SelectionStructureMode SingleReport and StructureMode Reports|Links, a
            // link is selectable because StructureMode contains Links. Without SingleReport and
            // with SelectionStructureMode Reports, the same link is listed but cannot be selected.
            return (SelectionStructureMode & ReportingStructureMode.SingleReport) != 0
                ? (StructureMode & kind) != 0 : (SelectionStructureMode & kind) != 0;
        }

        public ListDocTree ListViewDocument
        {
            get { return document; }
        }
    }

    /// <summary>
    /// Lists the folders of the connection's report catalog with their reports as a tree; the
    /// reports of the kinds in SelectionStructureMode can be selected.
    /// </summary>
    public class ReportBrowser : UserControl
    {
        private readonly ReportBrowserDocumentBase document = new ReportBrowserDocumentBase();
        private readonly ListViewTree view = new ListViewTree();

        public ReportBrowser()
        {
            view.Dock = DockStyle.Fill;
            view.UsedDocument = document.ListViewDocument;
            Controls.Add(view);
            // Re-raised with the browser, not the inner tree, as sender.
            view.SelectionChanged += delegate { if (ActiveItemChanged != null) ActiveItemChanged(this, EventArgs.Empty); };
        }

        public event EventHandler ActiveItemChanged;

        public IApplicationConnection ApplicationConnection { get; set; }

        public bool CheckboxSelectionMode { get; set; }

        public bool CheckSpecialPermission { get; set; }

        public ReportBrowserDocumentBase Document
        {
            get { return document; }
        }

        private IEnumerable<ITreeNode> Nodes
        {
            // Read from the document on every use, so it reflects the tree as it stands after the
            // latest Reload.
            get { return document.ListViewDocument.RootNode.GetChilds(true).Cast<ITreeNode>(); }
        }

        /// <summary>Reads the catalog's folders again (opened nodes stay open when keepState).</summary>
        public void Reload(bool keepState)
        {
            ITreeNode root = document.ListViewDocument.RootNode;
            // Existing nodes are removed first, so with no connection or catalog the tree is left
            // empty.
            root.RemoveChilds(true);
            IFolderCollection folders = ApplicationConnection != null && ApplicationConnection.ReportCatalog != null
                ? ApplicationConnection.ReportCatalog.Folders : null;
            if (folders == null)
            {
                return;
            }
            foreach (IFolder folder in folders)
            {
                // Lists filters only root folders; their subfolders are added by AddFolder without
                // that check.
                if (document.Lists(folder))
                    AddFolder(root, folder);
            }
        }

        private void AddFolder(ITreeNode parent, IFolder folder)
        {
            // The folder node stores ItemType None, so a folder node never matches a kind test
            // such as the one in SelectFirstItem. Subfolders are added before the folder's
            // reports, so they come first under it.
            ITreeNode node = parent.AddChild(folder.LocalizedName ?? folder.Name, true, 8,
                new ReportBrowserDocumentBase.NodeData(folder, null, ReportingStructureMode.None));
            if (folder.Folders != null)
            {
                foreach (IFolder child in folder.Folders)
                {
                    AddFolder(node, child);
                }
            }
            if (folder.Reports != null)
            {
                foreach (IReportBase report in folder.Reports)
                {
                    ReportingStructureMode kind = ReportBrowserDocumentBase.KindOf(report);
                    // Reports of kinds not in StructureMode get no node at all, unlike
                    // unselectable kinds, which are shown but not selectable.
                    if ((document.StructureMode & kind) == 0)
                    {
                        continue;
                    }
                    ITreeNode reportNode = node.AddChild(report.LocalizedName ?? report.Name, false, 34,
                        new ReportBrowserDocumentBase.NodeData(folder, report, kind));
                    // Computed once at build time; changing SelectionStructureMode afterwards
                    // needs a Reload.
                    reportNode.IsSelectable = document.IsSelectable(kind);
                }
            }
        }

        private static ReportBrowserDocumentBase.NodeData DataOf(ITreeNode node)
        {
            return node.UserData as ReportBrowserDocumentBase.NodeData;
        }

        /// <summary>Selects the node of a folder or report (by ID).</summary>
        public void SelectItem(object item)
        {
            IReportBase report = item as IReportBase;
            IFolder folder = item as IFolder;
            foreach (ITreeNode node in Nodes)
            {
                ReportBrowserDocumentBase.NodeData data = DataOf(node);
                // Report nodes also carry their folder, so the Report == null test keeps a folder
                // request from matching its reports. Every node is assigned, so earlier selections
                // are cleared, and an item that is neither report nor folder clears them all.
                bool match = data != null && (report != null ? data.Report != null && data.Report.ID == report.ID
                    : folder != null && data.Report == null && data.Folder != null && data.Folder.ID == folder.ID);
                node.Selected = match;
                if (match)
                {
                    document.ListViewDocument.EnsureNodeVisible(node.ID);
                }
            }
            // Raised even when no node matched.
            if (ActiveItemChanged != null)
            {
                ActiveItemChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>Selects the first item of the given kind.</summary>
        public void SelectFirstItem(ReportingStructureMode kind)
        {
            // Only report nodes can match, since folder nodes carry ItemType None. The first one
            // in Nodes order is used.
            ITreeNode first = Nodes.FirstOrDefault(n => DataOf(n) != null && (DataOf(n).ItemType & kind) != 0);
            if (first != null)
            {
                SelectItem(DataOf(first).Report ?? (object)DataOf(first).Folder);
            }
        }

        /// <summary>The selected reports.</summary>
        public IList SelectedReports
        {
            get
            {
                // Folder nodes are excluded even when selected; the result is a new List holding
                // the reports.
                return Nodes.Where(n => n.Selected && DataOf(n) != null && DataOf(n).Report != null)
                    .Select(n => DataOf(n).Report).ToList();
            }
        }

        /// <summary>The report of the selected node; null where a folder or nothing is selected.</summary>
        public IReportBase ActiveReport
        {
            get
            {
                // Takes the first selected node; a selected folder gives null because its NodeData
                // has no report.
                ITreeNode selected = Nodes.FirstOrDefault(n => n.Selected);
                return selected != null && DataOf(selected) != null ? DataOf(selected).Report : null;
            }
        }
    }

    /// <summary>A report browser shown as a drop-down field (the start report of the settings).</summary>
    public class ReportBrowserComboBox : ReportBrowser
    {
    }

    /// <summary>A dialog that lets the user pick reports (and folders) of the catalog.</summary>
    public class ReportForm : Form
    {
        private readonly ReportBrowser browser = new ReportBrowser();
        private readonly Button btnOK = new Button();
        private readonly Button btnCancel = new Button();
        private readonly Button btnHelp = new Button();

        public ReportForm(IApplicationConnection connection)
        {
            Text = Torvodex.Reporting.Forms.Resources.Strings.ReportForm_Caption;
            ClientSize = new System.Drawing.Size(420, 380);
            ShowInTaskbar = false;
            MinimizeBox = false;
            browser.ApplicationConnection = connection;
            browser.SetBounds(10, 10, 400, 320);
            browser.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            btnOK.Text = Torvodex.Reporting.Forms.Resources.Strings.Common_OK;
            btnOK.DialogResult = DialogResult.OK;
            btnOK.SetBounds(170, 345, 75, 23);
            btnCancel.Text = Torvodex.Reporting.Forms.Resources.Strings.Common_Cancel;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(252, 345, 75, 23);
            btnHelp.Text = "?";
            btnHelp.SetBounds(335, 345, 75, 23);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            Controls.AddRange(new Control[] { browser, btnOK, btnCancel, btnHelp });
            // Double-clicking a folder, or any node while SelectOnDoubleClick is off, leaves the
            // dialog open.
            browser.DoubleClick += delegate { if (SelectOnDoubleClick && browser.ActiveReport != null) { DialogResult = DialogResult.OK; } };
        }

        public bool ShowHelpButton
        {
            get { return btnHelp.Visible; }
            set { btnHelp.Visible = value; }
        }

        public SelectionMode SelectionMode { get; set; }

        public bool SelectOnDoubleClick { get; set; }

        public ReportingStructureMode StructureMode
        {
            get { return browser.Document.StructureMode; }
            set { browser.Document.StructureMode = value; }
        }

        public ReportingStructureMode SelectionStructureMode
        {
            get { return browser.Document.SelectionStructureMode; }
            set { browser.Document.SelectionStructureMode = value; }
        }

        public void Reload()
        {
            // Must follow setting StructureMode and SelectionStructureMode, because both are
            // applied only while the nodes are built.
            browser.Reload(false);
        }

        /// <summary>The selected reports.</summary>
        public IEnumerable<object> Selection
        {
            // Built from SelectedReports, so selected folders are not included.
            get { return browser.SelectedReports.Cast<object>(); }
        }
    }
}
