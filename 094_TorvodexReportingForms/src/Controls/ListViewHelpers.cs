using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Torvodex.ListControls;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.Reporting.Controls
{
    /// <summary>
    /// A toolbar for a list view: buttons of the caller's commands, handed to its callback, and
    /// buttons of ListViewCommands, carried out on the view the toolbar is attached to.
    /// </summary>
    public class ListViewToolbar<T> : ToolStrip
    {
        private readonly Func<T, bool> onCommand;
        private readonly ToolbarItemsBuilder builder;

        public ListViewToolbar(Func<T, bool> onCommand)
        {
            this.onCommand = onCommand;
            GripStyle = ToolStripGripStyle.Hidden;
            ImageList = ImageManager.Singleton.ImageList;
            builder = new ToolbarItemsBuilder(this);
        }

        public ToolbarItemsBuilder Builder
        {
            get { return builder; }
        }

        /// <summary>Adds the buttons of a list-view toolbar.</summary>
        public class ToolbarItemsBuilder
        {
            private readonly ListViewToolbar<T> toolbar;

            internal ToolbarItemsBuilder(ListViewToolbar<T> toolbar)
            {
                this.toolbar = toolbar;
            }

            public ToolStripButton AddButton(T command, int image, string tooltip)
            {
                return AddButton(command, image, tooltip, false);
            }

            public ToolStripButton AddButton(T command, int image, string tooltip, bool checkable)
            {
                ToolStripButton button = Add(command, image, tooltip);
                button.CheckOnClick = checkable;
                button.Click += delegate { toolbar.onCommand(command); };
                return button;
            }

            public ToolStripButton AddButton(ListViewCommands command, int image, string tooltip)
            {
                ToolStripButton button = Add(command, image, tooltip);
                button.Click += delegate { toolbar.Execute(command); };
                return button;
            }

            public void AddSeparator()
            {
                toolbar.Items.Add(new ToolStripSeparator());
            }

            private ToolStripButton Add(object tag, int image, string tooltip)
            {
                ToolStripButton button = new ToolStripButton();
                button.ImageIndex = image;
                button.ToolTipText = tooltip;
                button.DisplayStyle = ToolStripItemDisplayStyle.Image;
                button.Tag = tag;
                toolbar.Items.Add(button);
                return button;
            }
        }

        private ToolStripItem Find(object tag)
        {
            return Items.Cast<ToolStripItem>().FirstOrDefault(i => Equals(i.Tag, tag));
        }

        public void EnableButton(T command, bool enable)
        {
            ToolStripItem item = Find(command);
            if (item != null)
                item.Enabled = enable;
        }

        public void EnableButton(ListViewCommands command, bool enable)
        {
            ToolStripItem item = Find(command);
            if (item != null)
                item.Enabled = enable;
        }

        public void CheckButton(T command, bool check)
        {
            ToolStripButton item = Find(command) as ToolStripButton;
            if (item != null)
                item.Checked = check;
        }

        /// <summary>Removes the selected nodes of the view's document, as its event callback allows.</summary>
        private void Execute(ListViewCommands command)
        {
            ListViewTree view = Parent as ListViewTree;
            ListDocTree document = view != null ? view.UsedDocument as ListDocTree : null;
            if (document == null || command != ListViewCommands.Remove)
                return;
            foreach (ITreeNodeExt2 node in document.GetSelection().Cast<ITreeNodeExt2>().ToList())
            {
                bool recursive = true;
                if (document.Events != null && !document.Events.NodeDeleting(node, ref recursive))
                    continue;
                document.RemoveNode(node.ID, true);
                if (document.Events != null)
                    document.Events.NodeDeleted(node);
            }
        }
    }

    /// <summary>Orders the nodes of a list by the objects they hold.</summary>
    public class ListDocumentComparer<T> : IComparer<ITreeNode>
    {
        private readonly Comparison<T> comparison;
        private readonly bool descending;

        public ListDocumentComparer(Comparison<T> comparison, bool descending)
        {
            this.comparison = comparison;
            this.descending = descending;
        }

        public int Compare(ITreeNode x, ITreeNode y)
        {
            int result = comparison((T)x.UserData, (T)y.UserData);
            return descending ? -result : result;
        }
    }

    /// <summary>The event callback of a list document, handed to a parent control; all defaults allow.</summary>
    public class ListDocumentEvents<TParent> : IEventCallback
    {
        public ListDocumentEvents(TParent parent)
        {
            Parent = parent;
        }

        public TParent Parent { get; private set; }

        public virtual void SelectionChanged(ITreeNode newNode)
        {
        }

        public virtual bool NodeAdding(ITreeNodeExt2 sourceNode, out ITreeItemData itemData, out ITreeNodeExt2 newParentNode)
        {
            itemData = null;
            newParentNode = null;
            return false;
        }

        public virtual void NodeEdited(ITreeNodeExt2 node, int columnID)
        {
        }

        public virtual bool NodeDeleting(ITreeNodeExt2 node, ref bool recursive)
        {
            return true;
        }

        public virtual void NodeDeleted(ITreeNodeExt2 node)
        {
        }
    }

    /// <summary>List-view helpers of the reporting controls.</summary>
    public static class ListViewExtender
    {
        /// <summary>Shows the image as the node's icon.</summary>
        public static void SetNodeIcon(this ITreeNodeExt2 node, Images image)
        {
            node.StandardIcon = (int)image;
            node.OpenedIcon = (int)image;
        }
    }

    /// <summary>Builds a toolbar whose buttons carry their command in Tag.</summary>
    public class ToolbarBuilder
    {
        private ToolStrip toolbar;

        /// <summary>A toolbar at the top of the control; clicks go to the handler.</summary>
        public ToolStrip CreateToolbar(Control parent, ImageList images, ToolStripItemClickedEventHandler onClick)
        {
            toolbar = new ToolStrip();
            toolbar.GripStyle = ToolStripGripStyle.Hidden;
            toolbar.ImageList = images;
            toolbar.Dock = DockStyle.Top;
            toolbar.ItemClicked += onClick;
            parent.Controls.Add(toolbar);
            return toolbar;
        }

        public ToolStripButton AddButton(string text, object tag, int image, string tooltip)
        {
            ToolStripButton button = new ToolStripButton(text);
            button.Tag = tag;
            button.ImageIndex = image;
            button.ToolTipText = tooltip;
            toolbar.Items.Add(button);
            return button;
        }
    }

    /// <summary>A value with the name it is listed under (the common tools' node item).</summary>
    public class NodeItem<T> : Torvodex.Common.Tools.NodeItem<T>
    {
        public NodeItem(T value, Func<T, string> getName)
            : base(value, getName)
        {
        }
    }

    /// <summary>An enum value with the caption it is listed under.</summary>
    public class EnumNodeItem<T> : NodeItem<T> where T : struct
    {
        public EnumNodeItem(T value, string name)
            : base(value, v => name)
        {
        }
    }

    /// <summary>The captions of the kinds of book report.</summary>
    public static class BookReportTypeExtender
    {
        public static string Caption(this BookReportType type)
        {
            switch (type)
            {
                case BookReportType.CopyReport: return Torvodex.Reporting.Forms.Resources.Strings.BookReportType_CopyReport;
                case BookReportType.BlankPage: return Torvodex.Reporting.Forms.Resources.Strings.BookReportType_BlankPage;
                case BookReportType.BurstReport: return Torvodex.Reporting.Forms.Resources.Strings.BookReportType_BurstReport;
                default: return Torvodex.Reporting.Forms.Resources.Strings.BookReportType_Report;
            }
        }
    }

    /// <summary>Runs work under the wait cursor.</summary>
    public static class UIHelper
    {
        public static void WithWaitCursor(Action action)
        {
            Cursor previous = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                action();
            }
            finally
            {
                Cursor.Current = previous;
            }
        }
    }

    /// <summary>Runs changes of the object model.</summary>
    public static class ObjectModelHelper
    {
        /// <summary>Runs a change that only touches the local objects (no repository round trip).</summary>
        public static void ExecuteLocalOperation(Action action)
        {
            action();
        }
    }
}
