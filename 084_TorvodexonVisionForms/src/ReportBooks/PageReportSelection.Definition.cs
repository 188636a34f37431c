/*
 * Builds and edits a tree of the reports in a report book, with a parameter panel for the selected
 * report below it. Initialize sets up the list document, its columns, the toolbar and the panel,
 * and then wires the events. The nested ReportListEvents class routes list actions (selection,
 * add, edit, delete) back into this control. Toolbar commands move, indent or outdent nodes, and
 * UpdateReportStructure then rewrites each report's Position and IsChild from the tree order.
 * Removed reports are only queued in _reportToDelete, and UpdateToolbar recomputes the enabled
 * buttons after most changes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using AlnoLix.ObjectModel;
using AlnoLix.Tools;
using Torvodex.Common.ObjectModel;
using Torvodex.List.Executor.ListObjectModel;
using Torvodex.ListControls;
using Torvodex.onVision.Forms.Resources;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Common.Exceptions;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;
using ListViewExtender = Torvodex.Reporting.Controls.ListViewExtender;

namespace Torvodex.onVision.Forms.ReportBooks
{
    internal partial class ReportSelection : BaseControl
    {
        #region Definitions
        /// <summary>
        /// Command IDs for the toolbar, passed back to OnToolbarCommand; removal uses the shared
        /// ListViewCommands.Remove instead of an entry here.
        /// </summary>
        private enum CommandIDs
        { 
            Add = 1, 
            Up = 2, 
            Down = 3,
            Right = 4,
            Left = 5,
            BurstingController = 6,
        };

        /// <summary>
        /// Used both to create columns and to address cells; Report (0) is the list's existing
        /// first column, so its header is set rather than added.
        /// </summary>
        private enum ColumnIDs
        { 
            Report = 0, 
            Type = 1, 
            FileName = 2, 
        };
        #endregion

        #region Fields
        private ListViewToolbar<CommandIDs> _toolbar;
        /// <summary>
        /// Combo items for the Type column; BurstReport is not among them, so a burst report gets a
        /// fixed text cell instead of a combo.
        /// </summary>
        private List<NodeItem<BookReportType>> _reportBookTypeItems;
        /// <summary>
        /// Reports taken out of the tree but not yet deleted from the book; SaveContent deletes
        /// them and ClearContent drops the queue.
        /// </summary>
        private List<IBookReport> _reportToDelete;
        /// <summary>
        /// Passed to GetSelection, so selected nodes come back ordered by Position, which the Up,
        /// Down, Right and Left loops depend on.
        /// </summary>
        private ListDocumentComparer<IBookReport> _comparer;
        private ReportObjectsRanges _reportObjectsRanges;
        #endregion

        public ReportSelection()
        {
            InitializeComponent();
        }
        /// <summary>
        /// _reportToDelete is created here; Initialize creates the other fields.
        /// </summary>
        public ReportSelection(IApplicationConnection connection, ReportBookEditorMode mode) : base(connection, mode)
        {
            _reportToDelete = new List<IBookReport>();
        }
        #region Initialization
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        protected override void Initialize()
        {
            base.Initialize();

            InitializeComponent();

            _reportBookTypeItems = new List<NodeItem<BookReportType>>();
            _reportBookTypeItems.Add(new NodeItem<BookReportType>(BookReportType.Report, type => { return type.Caption(); }));
            _reportBookTypeItems.Add(new NodeItem<BookReportType>(BookReportType.CopyReport, type => { return type.Caption(); }));
            _reportBookTypeItems.Add(new NodeItem<BookReportType>(BookReportType.BlankPage, type => { return type.Caption(); }));

            // Orders by Position ascending; the false argument is passed through unchanged.
            _comparer = new ListDocumentComparer<IBookReport>((a, b) => { return a.Position.CompareTo(b.Position); }, false);
            ldReportList.SortingComparer = _comparer;
            // The data column numbers match ColumnIDs.Type and ColumnIDs.FileName.
            ldReportList.AddDataColumn(1);
            ldReportList.AddDataColumn(2);

            ldReportList.Events = new ReportListEvents(this);
            

            lvReportList.UsedDocument = ldReportList;
            lvReportList.IconImageList = ImageManager.Singleton.ImageList;
            lvReportList.MenuToolbarImageList = ImageManager.Singleton.ImageList;

            lvReportList.CaptionText = Strings.ReportSelection_Reports_Caption;

            lvReportList.Columns[0].HeaderText = Strings.ReportSelection_Column_Report;
            // Widths are shares of the list width at this moment: a 592-pixel list gives 177, 118
            // and 236 pixels for Report, Type and FileName.
            lvReportList.Columns[0].Width = (int)(0.3 * lvReportList.Width);
            lvReportList.Columns.AddColumn((int)ColumnIDs.Type, Strings.ReportSelection_Column_Type, (int)(0.2 * lvReportList.Width));
            lvReportList.Columns.AddColumn((int)ColumnIDs.FileName, Strings.ReportSelection_Column_FileName, (int)(0.4 * lvReportList.Width));

            _toolbar = new ListViewToolbar<CommandIDs>(OnToolbarCommand);
            _toolbar.Builder.AddButton(CommandIDs.Add, (int)Images.AddReport, Strings.ReportSelection_Tooltip_AddReport);
            _toolbar.Builder.AddButton(ListViewCommands.Remove, (int)Images.Delete, Strings.ReportSelection_Tooltip_RemoveReport);
            _toolbar.Builder.AddSeparator();
            _toolbar.Builder.AddButton(CommandIDs.Up, (int)Images.ArrowUp, Strings.ReportSelection_Tooltip_Up);
            _toolbar.Builder.AddButton(CommandIDs.Down, (int)Images.ArrowDown, Strings.ReportSelection_Tooltip_Down);
            _toolbar.Builder.AddButton(CommandIDs.Right, (int)Images.ArrowRight, Strings.ReportSelection_Tooltip_Right);
            _toolbar.Builder.AddButton(CommandIDs.Left, (int)Images.ArrowLeft, Strings.ReportSelection_Tooltip_Left);
            _toolbar.Builder.AddSeparator();
            // UpdateToolbar checks this button when the active report is the burst report.
            _toolbar.Builder.AddButton(CommandIDs.BurstingController, (int)Images.DeliveryReport, Strings.ReportSelection_Tooltip_DeliveryReport, true);
            lvReportList.AttachToolbar(_toolbar);
            lvReportList.ToolbarVisible = true;

            // The parameter editor fills the lower split panel and shows the selected book report.
            _reportObjectsRanges = new ReportObjectsRanges(Connection, IsDefinitionMode, this);
            _reportObjectsRanges.Dock = DockStyle.Fill;
            splitContainer.Panel2.Controls.Add(_reportObjectsRanges);

            // Must run after _toolbar and the list exist, because it reads the selection and sets
            // button states.
            UpdateToolbar();

            // Parameter edits are forwarded as field changes; a language change rewrites the node
            // captions.
            _reportObjectsRanges.GotDirty += OnEventReportParametersGotDirty;
            Connection.CommonSubSystem.LanguageChanged += OnLanguageChanged;
        }

        /// <summary>
        /// Adapts list callbacks to this control; Parent is the owning ReportSelection.
        /// </summary>
        private class ReportListEvents : ListDocumentEvents<ReportSelection>
        {
            public ReportListEvents(ReportSelection parent) : base(parent) { }

            public override void SelectionChanged(ITreeNode newNode)
            {
                Parent.UpdateToolbar();

                var report = newNode.Data<IBookReport>();

                // The panel is reassigned only when the report differs, so reselecting the same
                // node leaves it as it is.
                if (Parent._reportObjectsRanges.BookReport != report)
                {
                    Parent._reportObjectsRanges.BookReport = report;
                }
            }

            /// <summary>
            /// Adding through the list opens AddReport's dialog instead, which creates the nodes
            /// itself, so the outputs are null.
            /// </summary>
            public override bool NodeAdding(ITreeNodeExt2 sourceNode, out ITreeItemData itemData, out ITreeNodeExt2 newParentNode)
            {
                itemData = null;
                newParentNode = null;
                Parent.AddReport();
                return false;
            }

            /// <summary>
            /// A Type edit goes through the static SetBookReportType, which clears parameter flags
            /// tied to the old type; a FileName edit copies the cell text into the report.
            /// </summary>
            public override void NodeEdited(ITreeNodeExt2 node, int columnID)
            {
                var report = node.Data<IBookReport>();
                if (columnID == (int)ColumnIDs.Type)
                {
                    SetBookReportType(report, ((NodeItem<BookReportType>)node.GetComboSelectedItem((int)ColumnIDs.Type)).Value);
                    Parent.UpdateToolbar();
                }
                else if (columnID == (int)ColumnIDs.FileName)
                {
                    report.ReportFileName = node.GetColumnText((int)ColumnIDs.FileName);
                }
                Parent.OnValueFieldChanged(this, EventArgs.Empty);
            }

            /// <summary>
            /// The book report is only queued here; it is deleted in SaveContent. Its children are
            /// copied with ToList before being promoted, because moving them changes the child
            /// collection; the last is promoted first, so they keep their order.
            /// </summary>
            public override bool NodeDeleting(ITreeNodeExt2 node, ref bool recursive)
            {
                Parent._reportToDelete.Add(((ITreeNodeExt2)node).Data<IBookReport>());
                foreach (var child in node.GetChilds(false).Reverse().ToList())
                {
                    // child.Parent is still the node being deleted, so each child lands at root
                    // level just after it; Level 0 makes it top-level.
                    child.MoveNode(Parent.ldReportList.RootNode, child.Parent.Index + 1);
                    child.Level = 0;
                }
                // Positions and IsChild must be renumbered after the promotion, or the book keeps
                // the old nesting.
                Parent.UpdateReportStructure();

                Parent.OnValueFieldChanged(this, EventArgs.Empty);

                return true;
            }

            /// <summary>
            /// Only when the list becomes empty are the toolbar and the parameter panel reset.
            /// </summary>
            public override void NodeDeleted(ITreeNodeExt2 node)
            {
                if (Parent.ldReportList.Count == 0)
                {
                    Parent.UpdateToolbar();
                    Parent._reportObjectsRanges.Clear();
                }
            }
        }
        #endregion

        #region Visual Containers Events
        /// <summary>
        /// Runs one toolbar command on the position-ordered selection, then refreshes the list, the
        /// toolbar and the change notification.
        /// </summary>
        private bool OnToolbarCommand(CommandIDs id)
        {
            var selection = ldReportList.GetSelection(_comparer);

            switch (id)
            {
                case CommandIDs.Add:
                    AddReport();
                    break;

                case CommandIDs.Up:
                    // Forward order lets the topmost node move first; UpdateToolbar only enables
                    // Up when all nodes share a level and none is at index 0.
                    foreach (var node in selection)
                    {
                        node.Index -= 1;
                    }
                    UpdateReportStructure();
                    break;

                case CommandIDs.Down:
                    // Reverse order keeps selected nodes from swapping: with indices 2 and 3, 3
                    // moves to 4 first, then 2 moves to 3.
                    foreach (var node in selection.Reverse())
                    {
                        node.Index += 1;
                    }
                    UpdateReportStructure();
                    break;

                case CommandIDs.Right:
                    // The new parent is the root node just above the first selected node, and the
                    // selected nodes are appended to its children in order. For a selection at 3
                    // and 4, both go under root[2]. UpdateToolbar guarantees the first index is
                    // above 0.
                    var parent = ldReportList.RootNode[selection.First().Index - 1];
                    foreach (var node in selection)
                    {
                        node.MoveNode(parent, parent.ChildCount);
                        parent.Opened = true;
                    }
                    UpdateReportStructure();
                    break;

                case CommandIDs.Left:
                    // In reverse, each node is inserted right after its parent, so the earlier
                    // ones push the later ones down and the original order is kept.
                    foreach (var node in selection.Reverse())
                    {
                        node.MoveNode(ldReportList.RootNode, node.Parent.Index + 1);
                        node.Level = 0;
                    }
                    UpdateReportStructure();
                    break;

                case CommandIDs.BurstingController:
                    SetAsBurstingReport();
                    break;
            }
            lvReportList.Refresh();
            UpdateToolbar();
            // The sender is the list itself for Add and the active node otherwise.
            OnValueFieldChanged((id == CommandIDs.Add) ? (object)lvReportList : selection.ActiveNode, EventArgs.Empty);
            return true;
        }
        /// <summary>
        /// Derives every button state from the selection, ReadOnly and _allowEdit.
        /// </summary>
        private void UpdateToolbar()
        {
            var selection = ldReportList.GetSelection(_comparer);
            var activeNode = (selection.Count > 0) ? selection.ActiveNode : null;
            var report = (activeNode != null) ? activeNode.Data<IBookReport>() : null;
            bool edit = !this.ReadOnly && _allowEdit;
            bool hasSelection = edit && selection.Count > 0;
            // Up and Down need all selected nodes on the active node's level.
            bool hasEqualLevel = hasSelection && selection.All(n => n.Level == activeNode.Level);

            _toolbar.EnableButton(CommandIDs.Add, edit);
            _toolbar.EnableButton(ListViewCommands.Remove, hasSelection);
            _toolbar.EnableButton(CommandIDs.Up, hasEqualLevel && selection.All(n => n.Index > 0));
            // n.Parent.ChildCount - 1 is the last index among its siblings.
            _toolbar.EnableButton(CommandIDs.Down, hasEqualLevel && selection.All(n => n.Index < n.Parent.ChildCount - 1));
            _toolbar.EnableButton(CommandIDs.Left, hasSelection && selection.All(n => n.Level > 0));
            // Indenting is offered only when bursting is not allowed, and only for childless
            // top-level Report nodes that have a node above them.
            _toolbar.EnableButton(CommandIDs.Right, hasSelection && !this.AllowBursting && selection.All(n => n.Level == 0 && n.ChildCount == 0 && n.Data<IBookReport>().Type == BookReportType.Report) 
                                    && selection.First().Index > 0);
            // && binds tighter than ||: with exactly one node selected, the button sets a Report
            // as burst when bursting is allowed, or unsets an existing BurstReport. The Count
            // check comes before report is read, so a null report is not reached.
            _toolbar.EnableButton(CommandIDs.BurstingController, edit && selection.Count == 1 && (AllowBursting && report.Type == BookReportType.Report || report.Type == BookReportType.BurstReport));
            _toolbar.CheckButton(CommandIDs.BurstingController, activeNode != null && report.Type == BookReportType.BurstReport);
        }
        #endregion

        #region ReportSelection
        /// <summary>
        /// Shows a multi-select picker for reports, links and snapshots; a folder in the selection
        /// adds all its reports. New positions continue after the book's highest Position. Each new
        /// report takes the previous file name, starting from the first root node's. Only in an
        /// empty list does the first one get a name from its localized name. For example, adding A
        /// and B to an empty list gives A position 0 and a name from A, and B position 1 with A's
        /// file name.
        /// </summary>
        private void AddReport()
        {
            using (var invokeForm = new ReportForm(Connection))
            {
                invokeForm.ShowHelpButton = false;
                invokeForm.SelectionMode = SelectionMode.MultiSimple;
                invokeForm.SelectOnDoubleClick = true;
                invokeForm.StructureMode = ReportingStructureMode.Reports | ReportingStructureMode.Links | ReportingStructureMode.Snapshots;
                invokeForm.SelectionStructureMode = ReportingStructureMode.Reports | ReportingStructureMode.Links | ReportingStructureMode.Snapshots;
                invokeForm.Reload();

                if (invokeForm.ShowDialog(Connection.Parent.MainWindow) != DialogResult.OK)
                    return;

                int position = (ldReportList.Count > 0) ? ReportBook.Reports.Max(r => r.Position) + 1 : 0;
                string name = (ldReportList.Count > 0) ? ldReportList.RootNode[0].Data<IBookReport>().ReportFileName : null;
                foreach (var obj in invokeForm.Selection)
                {
                    if (obj is IReportBase)
                    {
                        var report = CreateBookReport(obj as IReportBase, position++, name);
                        name = report.ReportFileName;
                        AddNode(ldReportList.RootNode, report);
                    }
                    else
                    {
                        foreach (var subReport in (obj as IFolder).AllReports)
                        {
                            var report = CreateBookReport(subReport, position++, name);
                            name = report.ReportFileName;
                            AddNode(ldReportList.RootNode, report);
                        }
                    }
                }
            }

            if (ldReportList.Count > 0)
            {
                // Selects the last root node, which is the last report added.
                ldReportList.SelectNode(ldReportList.RootNode[ldReportList.RootNode.ChildCount - 1].ID,
                                        true, (int)ColumnIDs.Report);
            }
        }
        /// <summary>
        /// Adds the report to the book inside a local operation, chosen by report type, then places
        /// it at the top level. It falls back to a file name made from the localized name and makes
        /// every parameter visible and editable.
        /// </summary>
        private IBookReport CreateBookReport(IReportBase report, int position, string fileName)
        {
            IBookReport bookReport = null;
            ObjectModelHelper.ExecuteLocalOperation(() =>
            {
                switch (report.Type)
                {
                    case ReportType.Report:
                        bookReport = ReportBook.Reports.Add((IReport)report, BookReportType.Report);
                        break;

                    case ReportType.Link:
                        bookReport = ReportBook.Reports.Add((IReportLink)report, BookReportType.Report);
                        break;

                    case ReportType.Cube:
                        bookReport = ReportBook.Reports.Add((IReportSnapshot)report, BookReportType.Report);
                        break;
                }
            });

            bookReport.Position = position;
            bookReport.IsChild = false;
            bookReport.ReportFileName = fileName ?? FilePathHelper.MakeValidFileName(report.LocalizedName);

            foreach (var parameter in bookReport.Parameters)
            {
                parameter.IsVisible = true;
                parameter.IsEditable = true;
            }
            return bookReport;
        }

        /// <summary>
        /// Toggles the burst report: any current burst root node goes back to Report in data and
        /// display. The active node is promoted only if it is a different node, so clicking the
        /// current burst report just unmarks it. At most one root node stays BurstReport.
        /// </summary>
        private void SetAsBurstingReport()
        {
            var burstReport = (from ITreeNodeExt2 n in ldReportList.RootNode.GetChilds(false) 
                               where n.Data<IBookReport>().Type == BookReportType.BurstReport 
                               select n).FirstOrDefault();
            if (burstReport != null)
            {
                SetBookReportType(burstReport.Data<IBookReport>(), BookReportType.Report);
                SetBookReportType(burstReport, BookReportType.Report);
            }
            var newBurstReport = ldReportList.GetSelection().ActiveNode as ITreeNodeExt2;
            if (newBurstReport != burstReport)
            {
                SetBookReportType(newBurstReport.Data<IBookReport>(), BookReportType.BurstReport);
                SetBookReportType(newBurstReport, BookReportType.BurstReport);
            }
            
            _reportObjectsRanges.ResetBookReportType();
        }
        #endregion

        /// <summary>
        /// Bursting needs definition mode, more than single-report mode, and a book that can be
        /// used for bursting.
        /// </summary>
        private bool AllowBursting
        {
            get { return IsDefinitionMode && !IsSingleReportMode && (ReportBook as IBook).CanUseForBursting; }
        }

        internal void OnDeliverByChanged()
        {
            ClearError(ldReportList.GetSelection().ActiveNode);
        }

        #region SetValue, GetValue
        /// <summary>
        /// Nodes are named after the report, at level 1 when IsChild, with the icon chosen by
        /// report type. The FileName cell type differs for child and top-level reports.
        /// </summary>
        private ITreeNodeExt2 AddNode(ITreeNode parent, IBookReport report)
        {
            var node = parent.AddChild(report.Report.LocalizedName, false, report.IsChild ? 1 : 0, report) as ITreeNodeExt2;

            Images icon = Images.Report;
            switch (report.Report.Type)
            {
                case ReportType.Link:
                    icon = Images.ReportLink;
                    break;

                case ReportType.Cube:
                    icon = Images.CubeSnapshot;
                    break;
            }
            node.SetNodeIcon(icon);

            SetBookReportType(node, report.Type);
            node.SetColumnType((int)ColumnIDs.FileName, report.IsChild ? ColumnType.H_Edit : ColumnType.Edit);
            node.SetColumnText((int)ColumnIDs.FileName, report.ReportFileName);
            return node;
        }
        /// <summary>
        /// A burst report is shown bold with fixed type text; any other type gets the combo with
        /// the matching item selected.
        /// </summary>
        private void SetBookReportType(ITreeNodeExt2 node, BookReportType type)
        {
            if (type == BookReportType.BurstReport)
            {
                node.ItemFontStyle = System.Drawing.FontStyle.Bold;
                node.SetColumnType((int)ColumnIDs.Type, ColumnType.H_Edit);
                node.SetColumnText((int)ColumnIDs.Type, BookReportType.BurstReport.Caption());
                return;
            }
            node.ItemFontStyle = System.Drawing.FontStyle.Regular;
            node.SetColumnType((int)ColumnIDs.Type, ColumnType.Combo);
            node.SetComboItems((int)ColumnIDs.Type, _reportBookTypeItems);
            node.SetComboSelectedItem((int)ColumnIDs.Type, _reportBookTypeItems.First(t => type == t.Value));
        }
        /// <summary>
        /// Does nothing when the type is unchanged. Otherwise it clears the flag tied to the old
        /// type (SplitsResult when leaving Report, DrivesBursting when leaving BurstReport) before
        /// setting the new type.
        /// </summary>
        private static void SetBookReportType(IBookReport bookReport, BookReportType type)
        {
            if (bookReport.Type != type)
            {
                if (bookReport.Type == BookReportType.Report)
                {
                    foreach (var param in bookReport.Parameters)
                    {
                        param.SplitsResult = false;
                    }
                }
                else if (bookReport.Type == BookReportType.BurstReport)
                {
                    foreach (var param in bookReport.Parameters)
                    {
                        param.DrivesBursting = false;
                    }
                }
                bookReport.Type = type;
            }
        }
        /// <summary>
        /// Numbers nodes depth-first from 0: root A with child B, then C, gives A 0, B 1, C 2, and
        /// B gets IsChild true.
        /// </summary>
        private void UpdateReportStructure()
        {
            int position = 0;
            UpdateReportStructure(ldReportList.RootNode, ref position);
        }

        private void UpdateReportStructure(ITreeNode parent, ref int counter)
        {
            foreach (var node in parent)
            {
                node.Data<IBookReport>().Position = counter++;
                node.Data<IBookReport>().IsChild = (node.Level != 0);
                if (node.HasChildren)
                {
                    UpdateReportStructure(node, ref counter);
                }
            }
        }


        #endregion

        private void OnEventReportParametersGotDirty(object sender, EventArgs e)
        {
            OnValueFieldChanged(sender, e);
        }

        /// <summary>
        /// GetChilds(true) also yields child nodes, so every caption gets the new language.
        /// </summary>
        private void OnLanguageChanged(object sender, LanguageEventArgs e)
        {
            foreach (ITreeNodeExt2 report in ldReportList.RootNode.GetChilds(true))
            {
                report.Text = report.Data<IBookReport>().Report.LocalizedName;
            }
        }
    }
}
