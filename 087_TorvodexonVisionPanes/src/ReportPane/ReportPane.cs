/*
 * Wraps the reporting base pane so the main window sees the selection as raw repository objects.
 * Every change, whether made by code through Select or SelectRoot or by the user in the tree view,
 * ends in OnSelectionChanged. That method raises SelectionChanged and ActiveObjectChanged once per
 * new object. Changes the user starts are put to the SelectionChanging listeners through the
 * view's event, while changes made by code ask them directly. The selecting flag stops the view's
 * own events from asking or reporting a second time. Commands for the selection are limited to
 * importing into a selected folder, which the ReportPaneActions built from the same OVPanes carry
 * out.
 */
using System;
using System.Windows.Forms;
using Torvodex.ListControls;
using Torvodex.Reporting.ObjectModel.onVision;

using Torvodex.Reporting.Panes.Events;
using BaseReportPane = Torvodex.Reporting.Panes.ReportPane.ReportPane;

namespace Torvodex.onVision.Panes.ReportPane
{
    /// <summary>
    /// The report pane of the onVision main window: the repository tree of the reporting panes
    /// (097) with the selection events, commands and toolbar the main window works with.
    /// </summary>
    public class ReportPane : BaseReportPane
    {
        private readonly OVPanes panes;
        private readonly ReportPaneActions actions;
        /// <summary>
        /// True only while Select or SelectRoot change the tree themselves; the view handlers then
        /// stay silent, so listeners are asked and told exactly once.
        /// </summary>
        private bool selecting;
        /// <summary>
        /// The raw object last reported to listeners; OnSelectionChanged compares references with
        /// it to drop repeat notifications.
        /// </summary>
        private object lastSelection;

        public ReportPane(OVPanes panes)
            : base(panes.Session.Application.Context)
        {
            this.panes = panes;
            actions = new ReportPaneActions(panes);
            View.SelectionChanging += View_SelectionChanging;
            View.SelectionChanged += View_SelectionChanged;
            View.NodeDoubleClicked += View_NodeDoubleClicked;
            View.GotFocus += View_GotFocus;
            // The connection is already logged in when the main window creates its panes.
            Torvodex.Reporting.Common.IApplicationConnection connection = panes.Session.Connection.Connection;
            ShowConnection(connection);
        }

        public event EventHandler ActiveObjectChanged;
        public event EventHandler<PaneEventArgs<ReportPaneCommands>> ShowProperties;
        public event EventHandler<PaneEventArgs<ReportPaneCommands>> ShowSettings;
        public event EventHandler<PaneCancelEventArgs<ReportPaneCommands>> SelectionChanging;
        public event EventHandler<PaneEventArgs<ReportPaneCommands>> SelectionChanged;
        public event EventHandler<PaneEventArgs<ReportPaneCommands>> NodeDoubleClicked;
        public event EventHandler<PaneEventArgs<ReportPaneCommands>> NodeRefreshed;
        public event EventHandler<PaneEventArgs<ReportPaneCommands>> NodeEdited;
        public event EventHandler<PaneEventArgs<ReportPaneCommands>> OpenActiveObject;
        public new event EventHandler<EventArgs> GotFocus;

        public bool ShowToolbar { get; set; }

        internal ReportPaneActions Document
        {
            get { return actions; }
        }

        /// <summary>The object behind the selected node (catalog, folder, report …).</summary>
        public object RawSelection
        {
            get
            {
                Torvodex.Reporting.Panes.PaneObjectBase selected = document.SelectedObject;
                return selected == null ? null : selected.Object;
            }
        }

        /// <summary>Shows the pane's tree in the parent control.</summary>
        public void AddToParent(Control parent)
        {
            // Fill docking with the view brought to the front of the z-order makes it take the
            // space left over by any other docked controls in the parent.
            View.Dock = DockStyle.Fill;
            parent.Controls.Add(View);
            View.BringToFront();
        }

        /// <summary>Selects the report (its folders opened first) and tells the listeners.</summary>
        public bool SelectLazy(IReportBase report)
        {
            return Select((object)report);
        }

        public bool Select(IReportBase report)
        {
            return Select((object)report);
        }

        /// <summary>
        /// Selects the node showing the object; the listeners of SelectionChanging may refuse.
        /// False where no node shows it or the change was refused.
        /// </summary>
        public bool Select(object data)
        {
            // Null selects nothing and raises no events.
            if (data == null)
            {
                return false;
            }
            // For a report, the folders above it are opened before the listeners are asked; other
            // objects arrive as null and open nothing.
            OpenParents(data as IReportBase);
            PaneCancelEventArgs<ReportPaneCommands> changing = new PaneCancelEventArgs<ReportPaneCommands>(PaneObjectOf(data));
            if (SelectionChanging != null)
            {
                SelectionChanging(this, changing);
            }
            if (changing.Cancel)
            {
                return false;
            }
            // Set so that the view's own SelectionChanging and SelectionChanged events, fired by
            // the tree change, do not ask or notify listeners again; the finally block clears it
            // even when the selection fails or throws.
            selecting = true;
            try
            {
                if (!document.Select(data))
                {
                    return false;
                }
            }
            finally
            {
                selecting = false;
            }
            // Raised outside the guard; if the object is the one already reported, nothing is
            // raised.
            OnSelectionChanged();
            return true;
        }

        public new void SelectRoot(bool expand)
        {
            // Same guard as in Select, but the SelectionChanging listeners are never asked before
            // the root is selected.
            selecting = true;
            try
            {
                base.SelectRoot(expand);
            }
            finally
            {
                selecting = false;
            }
            OnSelectionChanged();
        }

        /// <summary>Reads the selected node's children again.</summary>
        public void RefreshSelection(bool deep)
        {
            ITreeNode node = document.GetSelection().ActiveNode;
            // Acts only when the active node is backed by a pane object; other nodes and an empty
            // selection do nothing and raise no NodeRefreshed.
            if (node != null && node.Provider is Torvodex.Reporting.Panes.PaneObjectBase)
            {
                ((Torvodex.Reporting.Panes.PaneObjectBase)node.Provider).Refresh();
                if (NodeRefreshed != null)
                {
                    NodeRefreshed(this, new PaneEventArgs<ReportPaneCommands>(PaneObjectOf(RawSelection)));
                }
            }
        }

        public void RefreshSelectionTexts()
        {
            View.Refresh();
        }

        public bool UpdateCommandForSelection(ListViewCommands command)
        {
            return false;
        }

        public bool UpdateCommandForSelection(ReportPaneCommands command)
        {
            // Import is the only command offered, and only with a folder selected;
            // HandleCommandForSelection checks the same condition, so a disabled import is never
            // carried out.
            return command == ReportPaneCommands.Import && SelectedFolder != null;
        }

        public void HandleCommandForSelection(ListViewCommands command)
        {
        }

        public void HandleCommandForSelection(ReportPaneCommands command)
        {
            if (command == ReportPaneCommands.Import && SelectedFolder != null)
            {
                actions.Import(SelectedFolder);
            }
        }

        internal PaneObject PaneObjectOf(object data)
        {
            // A book is tested before the general report base, so an object that is both becomes
            // Book. Anything else, null included, stays None; for example, PaneObjectOf(null)
            // gives a pane object of type None holding null.
            ReportPaneObjectType type = ReportPaneObjectType.None;
            if (data is Torvodex.Reporting.ObjectModel.onVision.IBook)
            {
                type = ReportPaneObjectType.Book;
            }
            else if (data is IReportBase)
            {
                type = ReportPaneObjectType.Report;
            }
            else if (data is IFolder)
            {
                type = ReportPaneObjectType.Folder;
            }
            else if (data is IReportCatalog)
            {
                type = ReportPaneObjectType.Catalog;
            }
            return new PaneObject(type, data);
        }

        private void OpenParents(IReportBase report)
        {
            if (report == null)
            {
                return;
            }
            System.Collections.Generic.List<IFolder> folders = new System.Collections.Generic.List<IFolder>();
            // Walks up the parent chain inserting at the front, so the list runs outermost first:
            // a report in Finance/Q1 yields [Finance, Q1], and each folder is opened after the one
            // holding it.
            for (IFolder folder = report.Parent; folder != null; folder = folder.Parent)
            {
                folders.Insert(0, folder);
            }
            foreach (IFolder folder in folders)
            {
                // Nodes are matched by reference on the object their pane object wraps; a folder
                // with no matching node is skipped.
                ITreeNode node = document.GetNode(n => n.Provider is Torvodex.Reporting.Panes.PaneObjectBase && ((Torvodex.Reporting.Panes.PaneObjectBase)n.Provider).Object == folder);
                if (node != null)
                {
                    node.Opened = true;
                }
            }
        }

        private void OnSelectionChanged()
        {
            object selection = RawSelection;
            // Reference comparison: a change from null to null, or back to the object already
            // reported, raises nothing.
            if (Object.ReferenceEquals(selection, lastSelection))
            {
                return;
            }
            // Updated before the events are raised, so a selection a handler makes is compared
            // against the new object; SelectionChanged then comes before ActiveObjectChanged.
            lastSelection = selection;
            if (SelectionChanged != null)
            {
                SelectionChanged(this, new PaneEventArgs<ReportPaneCommands>(PaneObjectOf(selection)));
            }
            if (ActiveObjectChanged != null)
            {
                ActiveObjectChanged(this, EventArgs.Empty);
            }
        }

        private void View_SelectionChanging(object sender, ListControlCancelEventArgs e)
        {
            // While selecting, Select has already asked the listeners; with no listeners, the
            // view's change simply goes ahead.
            if (selecting || SelectionChanging == null)
            {
                return;
            }
            // The target node's wrapped object becomes the event data; a missing node, or one with
            // no pane object, gives a pane object of type None.
            Torvodex.Reporting.Panes.PaneObjectBase target = e.Node == null ? null : e.Node.Provider as Torvodex.Reporting.Panes.PaneObjectBase;
            PaneCancelEventArgs<ReportPaneCommands> changing = new PaneCancelEventArgs<ReportPaneCommands>(PaneObjectOf(target == null ? null : target.Object));
            SelectionChanging(this, changing);
            // Copying Cancel back makes the view keep its current selection when any listener
            // refused.
            e.Cancel = changing.Cancel;
        }

        private void View_SelectionChanged(object sender, ListControlEventArgs e)
        {
            // Only changes the user makes in the tree reach this point with selecting false.
            if (!selecting)
            {
                OnSelectionChanged();
            }
        }

        private void View_NodeDoubleClicked(object sender, ListControlEventArgs e)
        {
            if (NodeDoubleClicked != null)
            {
                // Reports the current selection rather than the clicked node's own object.
                NodeDoubleClicked(this, new PaneEventArgs<ReportPaneCommands>(PaneObjectOf(RawSelection)));
            }
        }

        private void View_GotFocus(object sender, EventArgs e)
        {
            // Re-raised with the pane as sender; this event hides the control's own GotFocus.
            if (GotFocus != null)
            {
                GotFocus(this, EventArgs.Empty);
            }
        }

        public new bool ContainsFocus
        {
            // Hides the inherited member and answers for the tree view alone.
            get { return View.ContainsFocus; }
        }
    }
}
