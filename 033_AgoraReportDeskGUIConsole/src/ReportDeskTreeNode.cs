/*
 * A console tree item for one report node that loads its children on first expansion by calling
 * ReportDeskConsoleDisplay. It forwards selection and double-clicks to the owning
 * ReportDeskConsole, and it rejects every drop.
 */
using System;
using System.Windows.Forms;
using Agora.Console;
using Agora.Needle;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console 
{
    /// <summary>
    /// This contains information about Console nodes.  If
    /// the nodeID is -1, the node is a temporary node that is used
    /// for display only.
    /// </summary>
    public sealed class ReportDeskTreeNode : ConsoleTreeItem, IDoubleClickable
    {
        private int _nodeID;
        private int _category;
        private ReportDeskConsole _console;
        /// <summary>
        /// Stays true until the first Expand call; BeenExpanded reports the inverse.
        /// </summary>
        private bool _firstExpand = true;
        /// <summary>
        /// Set only by the constructor and the Title setter. The duplicate-title suffix is written
        /// to Text, so it does not change this value.
        /// </summary>
        private String _title = "";

        public ReportDeskTreeNode(int nodeID, int category, String title, ReportDeskConsole console)
            : base(title)
        {
            _nodeID = nodeID;
            _title = title;
            this._category = category;
            _console = console;
            // Every node shares the console's tree context menu.
            this.ContextMenuStrip = _console.TreeMenu;
        }

        public int NodeID
        {
            get { return _nodeID; }
        }
        public int Category
        {
            get { return _category; }
            set { _category = value; }
        }

        public bool BeenExpanded
        {
            get { return !_firstExpand; }
        }

        public String Title
        {
            get { return _title; }
            set { _title = value; }
        }

        /// <summary>
        /// The first call clears the placeholder and loads the real children, then sets
        /// IsRefreshRequired so the caller redraws. Later calls only mark the node as expanded.
        /// Errors are swallowed, and the method returns true in every case.
        /// </summary>
        public override bool Expand(ref bool IsRefreshRequired, string[] ExpandedGuids)
        {
            try
            {
                if (_firstExpand)
                {
                    try
                    {
                        ReportDeskConsoleDisplay.populateFromNode(this, _console.User, _console);
                    }
                    catch (Exception e) { }
                    IsRefreshRequired = true;
                }
                this.IsExpanded = true;
                // Cleared even when populating threw, so a failed load is not retried on later
                // expands; refreshNode can repopulate it.
                _firstExpand = false;
            }
            catch (Exception e) { }
            return true;
        }

        /// <summary>
        /// Records this node as the console's selection before asking the details view to update
        /// the menu, toolbar, display panel and status strip.
        /// </summary>
        public override void UpdateConsole()
        {
            _console.setSelectedReportDeskTreeNode(this);
            _console.ConsoleDetails.DisplayObjectUpdate(_console.ConsoleMenuStrip, _console.ConsoleToolStrip, _console.ConsoleDisplayPanel, _console.StatusStrip);
        }

        /// <summary>
        /// Report nodes never accept a dragged node, with or without a drop target.
        /// </summary>
        public override bool IsDropAllowed(TreeNodeExtender DraggedNode)
        {
            return false;
        }

        public override bool IsDropAllowedWithoutTarget()
        {
            return false;
        }

        public override void UpdateIconIndex()
        {
        }

        public void DoubleClick()
        {
            _console.TreeNodeDoubleClicked(this);
        }
    }
}
