/*
 * Fills an ObjectTree with two groups read from the connection's OLAP subsystem: the database
 * aliases, and the lists whose type lacks the String flag. It re-raises the tree's selection and
 * delete events as the pane's own. The constructor builds the tree before RefreshAll, which clears
 * and rebuilds it on each call. Select, Deselect, cut/copy/paste and delete all go through that
 * one tree, so Selection returns its node tags.
 */
using System;
using System.Windows.Forms;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Panes.Events;

namespace Torvodex.Reporting.Panes.DatabasePane.OnVision
{
    /// <summary>
    /// The database pane of the onVision main window: the connection's database aliases and its
    /// global (non-string) lists. Selecting a list offers it to the main window, which may refuse.
    /// </summary>
    public class OnVisionDatabasePane : BaseDatabasePane
    {
        private readonly IApplicationConnection connection;
        private readonly ObjectTree tree;
        /// <summary>
        /// Read only by RefreshAll; while true, the "Databases" group is built.
        /// </summary>
        private bool showAliases = true;

        public OnVisionDatabasePane(IApplicationConnection connection)
            : base((IApplicationContext)connection.Parent)
        {
            this.connection = connection;
            tree = new ObjectTree(this);
            // The same event args go on to the pane's subscribers, so a Cancel they set reaches
            // the tree's BeforeSelect; the sender becomes this pane.
            tree.SelectionChanging += (s, e) => { if (SelectionChanging != null) SelectionChanging(this, e); };
            tree.SelectionChanged += (s, e) => { if (SelectionChanged != null) SelectionChanged(this, e); };
            tree.NodeDeleting += (s, e) => { if (NodeDeleting != null) NodeDeleting(this, e); };
            tree.NodeDeleted += (s, e) => { if (NodeDeleted != null) NodeDeleted(this, e); };
            RegisterDatabaseAliasesEventsForLogging(connection);
            RefreshAll();
        }

        public event EventHandler<PaneCancelEventArgs> NodeDeleting;
        public event EventHandler<PaneNodeDeletedEventArgs> NodeDeleted;
        public event EventHandler RefreshGlobalVariables;
        public event EventHandler<PaneSelectionChangingEventArgs> SelectionChanging;
        public event EventHandler<PaneEventArgs> SelectionChanged;
        public event EventHandler<EditSettingsEventArgs> SettingsEditorNeeded;

        public override object Selection
        {
            get { return tree.Selection; }
        }

        internal TreeView Tree
        {
            get { return tree.Tree; }
        }

        protected override IApplicationConnection GetApplicationConnection()
        {
            return connection;
        }

        public override void Deselect()
        {
            tree.Deselect();
        }

        /// <summary>Shows the global list; NotImplementedException for a list the pane doesn't show.</summary>
        public void SelectGlobalList(IList list)
        {
            // Select changes the selection without raising SelectionChanging or SelectionChanged,
            // and fails where no node's Tag is this same list object.
            if (!tree.Select(list))
            {
                throw new NotImplementedException();
            }
        }

        /// <summary>Reads the aliases and global lists again.</summary>
        public void RefreshAll()
        {
            tree.Clear();
            IOlapSubSystem olap = connection.OlapSubSystem;
            // Without an OLAP subsystem the tree stays empty after the Clear above.
            if (olap == null)
            {
                return;
            }
            if (showAliases && olap.DatabaseAliases != null)
            {
                // Group nodes carry a null Tag, so selecting one gives a null Selection.
                TreeNode aliases = tree.Add(tree.Tree.Nodes, "Databases", null);
                foreach (IDatabaseAlias alias in olap.DatabaseAliases)
                {
                    tree.Add(aliases.Nodes, alias.UniqueName, alias);
                }
            }
            if (olap.Lists != null)
            {
                TreeNode lists = tree.Add(tree.Tree.Nodes, "Lists", null);
                foreach (IList list in olap.Lists)
                {
                    // This is a flag test: a list whose Type includes the String bit, alone or
                    // combined with others, is left out.
                    if ((list.Type & Torvodex.List.ListType.String) != Torvodex.List.ListType.String)
                    {
                        tree.Add(lists.Nodes, list.UniqueName, list);
                    }
                }
            }
            // New nodes start collapsed, so each rebuild expands them again.
            tree.Tree.ExpandAll();
        }

        /// <summary>The aliases are shown only where the catalog settings ask for them.</summary>
        public void RefreshOptionalNodesVisibility()
        {
            RefreshAll();
        }

        public bool CanCutActiveNode() { return tree.CanCut(); }
        public bool CanCopyActiveNode() { return tree.CanCopy(); }
        public bool CanPasteOnActiveNode() { return tree.CanPaste(); }
        public void DoCutActiveNode() { tree.Cut(); }
        public void DoCopyActiveNode() { tree.Copy(); }
        public void DoPasteOnActiveNode() { tree.Paste(); }

        /// <summary>Deletes the selected list where the main window lets it.</summary>
        public bool DeleteSelection()
        {
            IList list = Selection as IList;
            // Only a selected list can be deleted. The delete reports it as PaneObjectType.List
            // with its ID and a DeletedListInfo with no XML definition, and returns false where a
            // NodeDeleting handler cancels.
            return list != null && tree.DeleteSelected(PaneObjectType.List, list.ID, new DeletedListInfo(null, list.Type));
        }

        /// <summary>Asks the main window to carry out a command (design, properties, preview) on the selection.</summary>
        public void DoCommand(PaneCommand command)
        {
            // OnCommand belongs to the base pane; the current Selection goes with the command, and
            // it is null where nothing or a group node is selected.
            OnCommand(this, new PaneCommandEventArgs(command, Selection));
        }

        public void EditSettings(Type controlType)
        {
            if (SettingsEditorNeeded != null)
            {
                SettingsEditorNeeded(this, new EditSettingsEventArgs(controlType));
            }
        }

        public void OnRefreshGlobalVariables()
        {
            if (RefreshGlobalVariables != null)
            {
                RefreshGlobalVariables(this, EventArgs.Empty);
            }
        }
    }
}
