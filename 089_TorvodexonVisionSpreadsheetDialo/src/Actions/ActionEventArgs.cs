/*
 * Packs the tree node an action event refers to, plus an optional column ID, new value or
 * recursive flag, for event handlers. Each constructor fills the fields it receives, sets the rest
 * to defaults and records in ValidMembers which ones were supplied. A handler should check that
 * mask before trusting ColumnID, NewValue or Recursive.
 */
using System;
using Torvodex.ListControls;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    internal class ActionEventArgs : EventArgs
    {
        ITreeNode _node;
        int _columnID;
        object _newValue;
        bool _recursive;
        /// <summary>
        /// Flag mask of the members set by the chosen constructor; every constructor includes Node.
        /// </summary>
        ActionEventArgsMembers _validMembers;

        public ActionEventArgs(ITreeNode Node)
        {
            _node = Node;
            // -1 means no column was given; ValidMembers then lacks ColumnID.
            _columnID = -1;
            _newValue = null;
            _recursive = false;
            _validMembers = ActionEventArgsMembers.Node;
        }
        public ActionEventArgs(ITreeNode Node, int ColumnID)
        {
            _node = Node;
            _columnID = ColumnID;
            _newValue = null;
            _recursive = false;
            _validMembers = ActionEventArgsMembers.Node | ActionEventArgsMembers.ColumnID;
        }
        /// <summary>
        /// NewValue is only copied from the ref argument here, and the args expose no setter, so
        /// the caller's variable is never reassigned through them.
        /// </summary>
        public ActionEventArgs(ITreeNode Node, int ColumnID, ref object NewValue)
        {
            _node = Node;
            _columnID = ColumnID;
            _newValue = NewValue;
            _recursive = false;
            _validMembers = ActionEventArgsMembers.Node | ActionEventArgsMembers.ColumnID |
                ActionEventArgsMembers.NewValue;
        }
        public ActionEventArgs(ITreeNode Node, ref bool Recursive)
        {
            _node = Node;
            _recursive = Recursive;
            _columnID = -1;
            _newValue = null;
            _validMembers = ActionEventArgsMembers.Node | ActionEventArgsMembers.Recursive;
        }

        public ITreeNode Node
        {
            get { return _node; }
        }
        public int ColumnID
        {
            get { return _columnID; }
        }
        public object NewValue
        {
            get { return _newValue; }
        }
        public bool Recursive
        {
            get { return _recursive; }
        }

        public ActionEventArgsMembers ValidMembers
        {
            get { return _validMembers; }
        }
    }
}
