/*
 * Shows a tree of the connection's OLAP string lists, plus the report objects selected in the
 * spreadsheet, on top of an ObjectTree whose selection and delete events it raises again with the
 * pane as sender. RefreshAll clears and rebuilds the tree from the connection, and it always
 * creates the Report objects group first so SelectReportObject has somewhere to add. Selecting a
 * report object the tree does not show adds it to that group, while selecting an unshown string
 * list throws. Cut, copy and paste go straight to the tree, and AskToSave lets a subscriber save a
 * report and report back.
 */
using System;
using System.Windows.Forms;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Panes.Events;

namespace Torvodex.Reporting.Panes.UtilityPane
{
    /// <summary>
    /// The utility pane: the global string lists and string hierarchies of the connection, and
    /// the report object selected in the spreadsheet.
    /// </summary>
    public class UtilityPane : Pane
    {
        private readonly IApplicationConnection connection;
        private readonly EngineID engine;
        private readonly ObjectTree tree;
        /// <summary>
        /// The group node for report objects; each RefreshAll replaces it.
        /// </summary>
        private TreeNode reportObjects;

        public UtilityPane(IApplicationConnection connection, EngineID engine)
            : base((IApplicationContext)connection.Parent)
        {
            this.connection = connection;
            this.engine = engine;
            tree = new ObjectTree(this);
            // Each tree event is raised again with the pane as sender and the same arguments; the
            // pane's event is read when the tree fires, so handlers added after construction are
            // reached too.
            tree.SelectionChanging += (s, e) => { if (SelectionChanging != null) SelectionChanging(this, e); };
            tree.SelectionChanged += (s, e) => { if (SelectionChanged != null) SelectionChanged(this, e); };
            tree.NodeDeleting += (s, e) => { if (NodeDeleting != null) NodeDeleting(this, e); };
            tree.NodeDeleted += (s, e) => { if (NodeDeleted != null) NodeDeleted(this, e); };
            // Fills the tree only once the forwarding handlers are in place.
            RefreshAll();
        }

        public event EventHandler<PaneCancelEventArgs> NodeDeleting;
        public event EventHandler<PaneNodeDeletedEventArgs> NodeDeleted;
        public event EventHandler<PaneSelectionChangingEventArgs> SelectionChanging;
        public event EventHandler<PaneEventArgs> SelectionChanged;
        public event EventHandler<PaneAskForSaveReportEventArgs> AskForSaveReport;

        public object Selection
        {
            get { return tree.Selection; }
        }

        public EngineID Engine
        {
            get { return engine; }
        }

        internal TreeView Tree
        {
            get { return tree.Tree; }
        }

        public override void Deselect()
        {
            tree.Deselect();
        }

        public void RefreshAll()
        {
            tree.Clear();
            IOlapSubSystem olap = connection.OlapSubSystem;
            reportObjects = tree.Add(tree.Tree.Nodes, "Report objects", null);
            // Without an OLAP subsystem the tree shows only the empty Report objects group and is
            // not expanded.
            if (olap == null)
            {
                return;
            }
            if (olap.Lists != null)
            {
                TreeNode lists = tree.Add(tree.Tree.Nodes, "String lists", null);
                foreach (IList list in olap.Lists)
                {
                    // A flag test: a list is shown whenever its type has the String bit, whatever
                    // other bits it carries.
                    if ((list.Type & Torvodex.List.ListType.String) == Torvodex.List.ListType.String)
                    {
                        tree.Add(lists.Nodes, list.UniqueName, list);
                    }
                }
            }
            tree.Tree.ExpandAll();
        }

        /// <summary>The global variables (variable lists) are read again.</summary>
        public void DoRefreshGlobalVariables()
        {
            RefreshAll();
        }

        /// <summary>Shows the string list; NotImplementedException for a list the pane doesn't show.</summary>
        public void SelectGlobalStringList(IList list)
        {
            if (!tree.Select(list))
            {
                throw new NotImplementedException();
            }
        }

        /// <summary>Shows the report object selected in the spreadsheet under "Report objects".</summary>
        public void SelectReportObject(Torvodex.Reporting.ObjectModel.onVision.IReportObject reportObject)
        {
            // If Select finds no node, the object is added under the Report objects group, the
            // group is expanded and Select is tried once more.
            if (!tree.Select(reportObject))
            {
                tree.Add(reportObjects.Nodes, reportObject.Name, reportObject);
                reportObjects.Expand();
                tree.Select(reportObject);
            }
        }

        /// <summary>Asks the main window to save the report before an object of it changes; true when saved.</summary>
        public bool AskToSave(Torvodex.Reporting.ObjectModel.onVision.IReportBase report)
        {
            PaneAskForSaveReportEventArgs e = new PaneAskForSaveReportEventArgs(report);
            // Without a subscriber, the result is whatever ReportSaved the new arguments start
            // with.
            if (AskForSaveReport != null)
            {
                AskForSaveReport(this, e);
            }
            return e.ReportSaved;
        }

        /// <summary>
        /// The main window's clipboard commands go to the inner tree, which decides for its active
        /// node.
        /// </summary>
        public bool CanCutActiveNode() { return tree.CanCut(); }
        public bool CanCopyActiveNode() { return tree.CanCopy(); }
        public bool CanPasteOnActiveNode() { return tree.CanPaste(); }
        public void DoCutActiveNode() { tree.Cut(); }
        public void DoCopyActiveNode() { tree.Copy(); }
        public void DoPasteOnActiveNode() { tree.Paste(); }
    }
}
