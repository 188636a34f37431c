/*
 * Wraps a WinForms TreeView whose node Tags are the pane's objects and turns its selection changes
 * into pane events, while selecting in code raises none. A user's selection first goes to
 * SelectionChanging, whose Cancel can stop it, then to SelectionChanged. DeleteSelected asks
 * NodeDeleting before removing the node and then raises NodeDeleted. Cut and Copy remember the
 * selected object, and Paste adds a node for it under the selected node, finding its text by
 * reference.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Torvodex.Reporting.Panes.Events;

namespace Torvodex.Reporting.Panes
{
    /// <summary>
    /// The tree of objects a database or utility pane shows: a selection by the user is first
    /// offered to SelectionChanging (which may refuse it), then told by SelectionChanged; Delete
    /// asks NodeDeleting first; Cut/Copy/Paste move a node's object through the pane's clipboard.
    /// </summary>
    internal sealed class ObjectTree
    {
        private readonly Pane owner;
        private readonly TreeView tree = new TreeView();
        /// <summary>
        /// The object of the last Cut or Copy; it is kept after Paste, so it can be pasted again.
        /// </summary>
        private object cutOrCopied;
        /// <summary>
        /// True only while Select or Deselect set SelectedNode, so the BeforeSelect and AfterSelect
        /// handlers raise nothing for those changes.
        /// </summary>
        private bool selectingInCode;

        public ObjectTree(Pane owner)
        {
            this.owner = owner;
            tree.Dock = DockStyle.Fill;
            // Keeps the selected node highlighted when the tree loses focus.
            tree.HideSelection = false;
            tree.BeforeSelect += Tree_BeforeSelect;
            tree.AfterSelect += Tree_AfterSelect;
            owner.Controls.Add(tree);
        }

        public event EventHandler<PaneSelectionChangingEventArgs> SelectionChanging;
        public event EventHandler<PaneEventArgs> SelectionChanged;
        public event EventHandler<PaneCancelEventArgs> NodeDeleting;
        public event EventHandler<PaneNodeDeletedEventArgs> NodeDeleted;

        public TreeView Tree { get { return tree; } }

        public object Selection
        {
            get { return tree.SelectedNode == null ? null : tree.SelectedNode.Tag; }
        }

        public TreeNode Add(TreeNodeCollection parent, string text, object data)
        {
            TreeNode node = parent.Add(text);
            node.Tag = data;
            return node;
        }

        public void Clear()
        {
            tree.Nodes.Clear();
        }

        public void Deselect()
        {
            selectingInCode = true;
            // The finally resets the flag even if the assignment throws, so later user selections
            // still raise events.
            try
            {
                tree.SelectedNode = null;
            }
            finally
            {
                selectingInCode = false;
            }
        }

        /// <summary>Selects the node of the object without the selection events; false where no node shows it.</summary>
        public bool Select(object data)
        {
            TreeNode node = Find(tree.Nodes, data);
            if (node == null)
            {
                return false;
            }
            selectingInCode = true;
            try
            {
                tree.SelectedNode = node;
            }
            finally
            {
                selectingInCode = false;
            }
            return true;
        }

        public bool CanCut() { return Selection != null; }
        public bool CanCopy() { return Selection != null; }
        /// <summary>
        /// Paste needs both something cut or copied and a target node to add it under.
        /// </summary>
        public bool CanPaste() { return cutOrCopied != null && tree.SelectedNode != null; }

        public void Cut()
        {
            if (CanCut())
            {
                // Cut only records the object; the source node stays in the tree.
                cutOrCopied = Selection;
            }
        }

        public void Copy()
        {
            if (CanCopy())
            {
                cutOrCopied = Selection;
                Clipboard.SetText(tree.SelectedNode.Text);
            }
        }

        public void Paste()
        {
            if (CanPaste())
            {
                TreeNode source = Find(tree.Nodes, cutOrCopied);
                // The text comes from the node that holds the same object, or from ToString where
                // no node holds it any more.
                Add(tree.SelectedNode.Nodes, source != null ? source.Text : cutOrCopied.ToString(), cutOrCopied);
            }
        }

        /// <summary>Deletes the selected node where NodeDeleting lets it; true when deleted.</summary>
        public bool DeleteSelected(PaneObjectType type, Guid id, object deletedInfo)
        {
            TreeNode node = tree.SelectedNode;
            if (node == null)
            {
                return false;
            }
            // The handler gets the node's Tag; type, id and deletedInfo go only to NodeDeleted.
            PaneCancelEventArgs deleting = new PaneCancelEventArgs(node.Tag);
            if (NodeDeleting != null)
            {
                NodeDeleting(owner, deleting);
            }
            if (deleting.Cancel)
            {
                return false;
            }
            // The node is removed before NodeDeleted is raised, so handlers see the tree without
            // it.
            node.Remove();
            if (NodeDeleted != null)
            {
                NodeDeleted(owner, new PaneNodeDeletedEventArgs(type, id, deletedInfo));
            }
            return true;
        }

        private static TreeNode Find(TreeNodeCollection nodes, object data)
        {
            // Searches depth-first, parent before children, by reference, and the first match
            // wins; a null data therefore finds the first node with a null Tag, such as a group
            // node.
            foreach (TreeNode node in nodes)
            {
                if (Object.ReferenceEquals(node.Tag, data))
                {
                    return node;
                }
                TreeNode found = Find(node.Nodes, data);
                if (found != null)
                {
                    return found;
                }
            }
            return null;
        }

        private void Tree_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            // Skipped for changes made by Select or Deselect; when nobody listens, the change goes
            // ahead.
            if (selectingInCode || SelectionChanging == null)
            {
                return;
            }
            // Selection is still the old node's Tag here, because BeforeSelect runs before the
            // change.
            PaneSelectionChangingEventArgs changing = new PaneSelectionChangingEventArgs(Selection, e.Node == null ? null : e.Node.Tag, null);
            SelectionChanging(owner, changing);
            e.Cancel = changing.Cancel;
        }

        private void Tree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (!selectingInCode && SelectionChanged != null)
            {
                // Selection now reads the newly selected node's Tag.
                SelectionChanged(owner, new PaneEventArgs(Selection));
            }
        }
    }
}
