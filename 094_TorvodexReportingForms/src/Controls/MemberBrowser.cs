/*
 * Lists the members of an OLAP list as checkable nodes and lets the user filter, search and check
 * them. Reload reads the members by calculating the list, gives each a level from its parent
 * chain, and rebuilds the nodes of a ListDocTree that a ListViewTree shows. Check clicks,
 * selection changes, filter switches and right clicks go out as events. Filtering hides nodes
 * whose caption lacks the text, and next or previous search moves one selection through the
 * visible nodes. SearchBar is a tool strip that turns its buttons and keys into
 * FindOperationRequested events and can be docked above the list through AttachCustomControl. The
 * check, select and search methods act only on the nodes the last Reload built.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Torvodex.ListControls;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseObjectModel;

namespace Torvodex.Reporting.Controls
{
    /// <summary>A member browser's check box changed for a member.</summary>
    public class MemberCheckedEventArgs : EventArgs
    {
        public MemberCheckedEventArgs(MemberData member, bool isChecked)
        {
            Member = member;
            Checked = isChecked;
        }

        public MemberData Member { get; private set; }

        public bool Checked { get; private set; }
    }

    /// <summary>The members a browser shows, as the nodes of its list document.</summary>
    public class MemberBrowserDocumentBase
    {
        /// <summary>
        /// Holds the browser's nodes; Reload empties its root and fills it again.
        /// </summary>
        private readonly ListDocTree listViewDocument = new ListDocTree(DocDataMode.Sender, 1);

        /// <summary>A member shown in the browser (the UserData of its node).</summary>
        public class Member
        {
            /// <summary>
            /// ConvertToMemberData hands back this same instance, so identity and every field match
            /// what ReadMembers built.
            /// </summary>
            private readonly MemberData data;

            public Member(MemberData data)
            {
                this.data = data;
            }

            public MemberData ConvertToMemberData()
            {
                return data;
            }

            public int LevelNumber
            {
                get { return data.LevelNumber; }
            }
        }

        /// <summary>An attribute (column) of the members: its caption and unique name.</summary>
        public class MemberAttribute
        {
            /// <summary>
            /// Value holds a column name, as in RealMemberAttributes, which pairs each caption with
            /// a reader column name.
            /// </summary>
            public MemberAttribute(string caption, string value)
            {
                Caption = caption;
                Value = value;
            }

            public string Caption { get; private set; }

            public string Value { get; private set; }
        }

        public ListDocTree ListViewDocument
        {
            get { return listViewDocument; }
        }

        public SelectionMode CheckboxSelectionMode { get; set; }

        public IList<MemberAttribute> RealMemberAttributes
        {
            // Builds a new list on every read, so changes made to a returned list are not kept.
            get { return new List<MemberAttribute> { new MemberAttribute("Caption", "MEMBER_CAPTION"), new MemberAttribute("Unique name", "MEMBER_UNIQUE_NAME") }; }
        }
    }

    /// <summary>What a member browser is showing (its columns are kept per kind).</summary>
    public abstract class MemberBrowserBase : UserControl
    {
        /// <summary>
        /// AllowColumnsState records one of these in CurrentOwner.
        /// </summary>
        public enum TypesOfView
        {
            None,
            Members,
            Preview
        }
    }

    /// <summary>
    /// Browses the members of a list in a tree with check boxes; a check raises CheckStateChanged, a
    /// search filters the visible members by text.
    /// </summary>
    public class MemberBrowser : MemberBrowserBase
    {
        private readonly MemberBrowserDocumentBase document = new MemberBrowserDocumentBase();
        private readonly ListViewTree view = new ListViewTree();
        /// <summary>
        /// Filled by ReadMembers in the order the reader returned them; Reload makes one node per
        /// entry.
        /// </summary>
        private readonly List<MemberData> members = new List<MemberData>();
        private Control customControl;
        /// <summary>
        /// Null or empty means no filter, and every node with member data is visible.
        /// </summary>
        private string itemFilter;

        public MemberBrowser()
        {
            view.Dock = DockStyle.Fill;
            // The view shows the document's nodes and fills the control; its selection changes are
            // passed on as ActiveItemChanged.
            view.UsedDocument = document.ListViewDocument;
            Controls.Add(view);
            view.NodeCheckStateChanged += OnNodeCheckStateChanged;
            view.MouseUp += OnViewMouseUp;
            view.SelectionChanged += delegate { if (ActiveItemChanged != null) ActiveItemChanged(this, EventArgs.Empty); };
        }

        /// <summary>A right click asks the owner for the menu items of the selected node and shows them.</summary>
        private void OnViewMouseUp(object sender, MouseEventArgs e)
        {
            // Only a right click opens a menu, and only when someone handles
            // NodeContextMenuRequested.
            if (e.Button != MouseButtons.Right || NodeContextMenuRequested == null)
            {
                return;
            }
            // The first selected node is passed, or null when none is selected, so handlers must
            // accept a null Node.
            NodeContextMenuRequestedEventArgs args = new NodeContextMenuRequestedEventArgs(Nodes.FirstOrDefault(n => n.Selected));
            NodeContextMenuRequested(this, args);
            if (args.MenuItems == null)
            {
                return;
            }
            ContextMenuStrip menu = new ContextMenuStrip();
            menu.ImageList = ImageManager.Singleton.ImageList;
            List<ToolStripItem> items = new List<ToolStripItem>();
            // The enumerator is read once, to its end; its items are collected so they can be
            // added in one AddRange.
            while (args.MenuItems.MoveNext())
            {
                items.Add(args.MenuItems.Current);
            }
            menu.Items.AddRange(items.ToArray());
            // On close, the caller's items are removed from this menu again.
            menu.Closed += delegate { menu.Items.Clear(); };
            menu.Show(view, e.Location);
        }

        /// <summary>A member's check box was clicked in the view.</summary>
        private void OnNodeCheckStateChanged(object sender, ListControlEventArgs e)
        {
            // Nodes whose UserData is not a browser Member raise nothing.
            ITreeNode node = e.Node as ITreeNode;
            MemberData data = node != null ? DataOf(node) : null;
            if (data != null && CheckStateChanged != null)
            {
                // Checked is true only for CheckboxState.Checked; any other state is reported as
                // false.
                CheckStateChanged(this, new MemberCheckedEventArgs(data, node.CheckState == CheckboxState.Checked));
            }
        }

        public event EventHandler<NodeContextMenuRequestedEventArgs> NodeContextMenuRequested;
        public event EventHandler ActiveItemChanged;
        public event EventHandler FilterModeChanged;
        public event EventHandler<MemberCheckedEventArgs> CheckStateChanged;

        public IApplicationContext ApplicationContext { get; set; }
        public Torvodex.Olap.ObjectModel.IList List { get; set; }
        public string[] ActiveMembers { get; set; }
        public bool CheckboxSelectionMode { get; set; }
        public object Cube { get; set; }
        public TypesOfView CurrentOwner { get; set; }
        public CustomNodesPosition CustomNodesPosition { get; set; }
        public object CustomNodesSupport { get; set; }
        public bool DiscardChanges { get; set; }
        public object Hierarchy { get; set; }
        public object Level { get; set; }
        public string MdxStatement { get; set; }
        public SelectionMode SelectionMode { get; set; }
        public bool SuspendReload { get; set; }
        public bool UseDefaultContextMenu { get; set; }

        public string ItemFilter
        {
            get { return itemFilter; }
            set { itemFilter = value; }
        }

        public MemberBrowserDocumentBase Document
        {
            get { return document; }
        }

        public bool IsFilterMode
        {
            // True for any non-empty filter; SetItemFilter compares this value before and after a
            // change.
            get { return !string.IsNullOrEmpty(itemFilter); }
        }

        public void AllowColumnsState(TypesOfView view)
        {
            CurrentOwner = view;
        }

        public void HiddenColumnsStateSave()
        {
        }

        public void Reload()
        {
            // While SuspendReload is set, the nodes from the previous reload stay as they are.
            if (SuspendReload)
            {
                return;
            }
            ReadMembers();
            ListDocTree doc = document.ListViewDocument;
            // Old nodes are dropped and new ones made, so nothing carries check or selection state
            // over from the old nodes.
            doc.RootNode.RemoveChilds(true);
            foreach (MemberData member in members)
            {
                ITreeNode node = doc.RootNode.AddChild(member.Caption, false, -1, new MemberBrowserDocumentBase.Member(member));
                node.HasCheckBox = true;
                // The current filter is applied at once, so a reload under a filter shows only
                // matching members.
                node.Visible = Matches(member);
            }
        }

        /// <summary>
        /// Reads the members of the list by calculating it; a member's level is its depth below the
        /// members without a parent in the result (those are level 1).
        /// </summary>
        private void ReadMembers()
        {
            // Cleared first, so a null List leaves the browser empty after Reload.
            members.Clear();
            if (List == null)
            {
                return;
            }
            // Maps each unique name read so far to the level it was given.
            Dictionary<string, int> levels = new Dictionary<string, int>();
            using (Torvodex.Olap.ObjectModel.IListDataReader reader = List.Calculate(false))
            {
                while (reader.Read())
                {
                    IMember member = reader.Current;
                    int parentLevel;
                    // A parent must be read before its children. For example, [All] with no parent
                    // gets 1, [A] under [All] gets 2, and [A1] under [A] gets 3. A member whose
                    // parent is not yet in the map also gets 1.
                    int level = member.ParentUniqueName != null && levels.TryGetValue(member.ParentUniqueName, out parentLevel) ? parentLevel + 1 : 1;
                    // A repeated unique name overwrites its level entry and is added to the list
                    // again.
                    levels[member.UniqueName] = level;
                    members.Add(new MemberData(member.UniqueName, member.Caption, member.ParentUniqueName, level));
                }
            }
        }

        private bool Matches(MemberData member)
        {
            // Case-insensitive substring match in the current culture: filter "nor" matches
            // "North". A null caption counts as empty, so it is hidden under any non-empty filter.
            return string.IsNullOrEmpty(itemFilter) || (member.Caption ?? string.Empty).IndexOf(itemFilter, StringComparison.CurrentCultureIgnoreCase) >= 0;
        }

        private IEnumerable<ITreeNode> Nodes
        {
            // Each use enumerates the document again, so it always reflects the nodes of the last
            // Reload.
            get { return document.ListViewDocument.RootNode.GetChilds(true).Cast<ITreeNode>(); }
        }

        private static MemberData DataOf(ITreeNode node)
        {
            // Nodes without a Member as UserData give null; callers skip them.
            MemberBrowserDocumentBase.Member member = node.UserData as MemberBrowserDocumentBase.Member;
            return member == null ? null : member.ConvertToMemberData();
        }

        public MemberData[] GetSelectedMembers()
        {
            // Hidden nodes are left out even when they are still selected.
            return Nodes.Where(n => n.Visible && n.Selected).Select(DataOf).Where(m => m != null).ToArray();
        }

        public MemberData[] GetAllVisibleMembers()
        {
            return Nodes.Where(n => n.Visible).Select(DataOf).Where(m => m != null).ToArray();
        }

        /// <summary>Checks the given members (without raising CheckStateChanged).</summary>
        public void CheckMembers(MemberData[] checkedMembers)
        {
            // Replaces the whole check state: every node not named here is unchecked. A null array
            // throws from Select.
            HashSet<string> names = new HashSet<string>(checkedMembers.Select(m => m.UniqueName));
            foreach (ITreeNode node in Nodes)
            {
                MemberData data = DataOf(node);
                node.CheckState = data != null && names.Contains(data.UniqueName) ? CheckboxState.Checked : CheckboxState.Unchecked;
            }
        }

        /// <summary>Checks or unchecks a member and tells the listeners.</summary>
        public void SetChecked(MemberData member, bool isChecked)
        {
            // Every node with that unique name is changed, matched by name rather than by
            // instance.
            foreach (ITreeNode node in Nodes)
            {
                MemberData data = DataOf(node);
                if (data != null && data.UniqueName == member.UniqueName)
                {
                    node.CheckState = isChecked ? CheckboxState.Checked : CheckboxState.Unchecked;
                }
            }
            // Raised once, even when no node matched.
            if (CheckStateChanged != null)
            {
                CheckStateChanged(this, new MemberCheckedEventArgs(member, isChecked));
            }
        }

        public void SelectItems(string[] uniqueNames)
        {
            foreach (ITreeNode node in Nodes)
            {
                MemberData data = DataOf(node);
                // Every other node, hidden ones included, is deselected; ActiveItemChanged follows
                // once.
                node.Selected = data != null && uniqueNames.Contains(data.UniqueName);
            }
            if (ActiveItemChanged != null)
            {
                ActiveItemChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>Unchecks and deselects the members (a selection of them was removed).</summary>
        public void DeselectItems(string[] uniqueNames)
        {
            foreach (ITreeNode node in Nodes)
            {
                MemberData data = DataOf(node);
                // Only the named nodes change; others keep their check and selection.
                if (data != null && uniqueNames.Contains(data.UniqueName))
                {
                    node.CheckState = CheckboxState.Unchecked;
                    node.Selected = false;
                }
            }
        }

        public void AttachCustomControl(ICustomControl control)
        {
            // Replaces any earlier control; passing null only removes it.
            if (customControl != null)
            {
                Controls.Remove(customControl);
                customControl = null;
            }
            if (control != null)
            {
                customControl = control.Control;
                customControl.Dock = DockStyle.Top;
                Controls.Add(customControl);
            }
        }

        public void SetItemFilter(string text, string column)
        {
            bool wasFilter = IsFilterMode;
            // The column argument plays no part in matching; only the caption is compared.
            itemFilter = text;
            foreach (ITreeNode node in Nodes)
            {
                MemberData data = DataOf(node);
                node.Visible = data != null && Matches(data);
            }
            // Raised only on a switch between unfiltered and filtered: changing "a" to "ab" raises
            // nothing, while "a" to "" does.
            if (wasFilter != IsFilterMode && FilterModeChanged != null)
            {
                FilterModeChanged(this, EventArgs.Empty);
            }
        }

        public void ClearFilter()
        {
            // With no text, every node with member data becomes visible again.
            SetItemFilter(null, null);
        }

        /// <summary>Selects every visible member.</summary>
        public void FindAllItems()
        {
            foreach (ITreeNode node in Nodes)
            {
                // Selection becomes equal to visibility, so hidden nodes are deselected.
                node.Selected = node.Visible;
            }
        }

        public void FindNextItem()
        {
            MoveSelection(1);
        }

        public void FindPreviousItem()
        {
            MoveSelection(-1);
        }

        /// <summary>
        /// Steps the single selection through the visible nodes and wraps at either end. With 4
        /// visible nodes and index 3 selected, step 1 gives (3+1+4)%4 = 0; from index 0, step -1
        /// gives (0-1+4)%4 = 3. Adding the count keeps the sum non-negative, because C# % takes the
        /// sign of the dividend. With nothing selected, the first node is chosen in either
        /// direction. Only the first selected node counts, and selected hidden nodes are not
        /// touched.
        /// </summary>
        private void MoveSelection(int step)
        {
            List<ITreeNode> visible = Nodes.Where(n => n.Visible).ToList();
            if (visible.Count == 0)
            {
                return;
            }
            int current = visible.FindIndex(n => n.Selected);
            int next = current < 0 ? 0 : (current + step + visible.Count) % visible.Count;
            foreach (ITreeNode node in visible)
            {
                node.Selected = false;
            }
            visible[next].Selected = true;
        }

    }

    /// <summary>A search field with find, next, previous and discard buttons and a column choice.</summary>
    public class SearchBar : ToolStrip, ICustomControl
    {
        public class ColumnInfo
        {
            public string Caption { get; set; }
            public string UniqueName { get; set; }

            /// <summary>
            /// The combo box shows the caption.
            /// </summary>
            public override string ToString()
            {
                return Caption;
            }
        }

        private readonly ToolStripTextBox findText = new ToolStripTextBox();
        private readonly ToolStripComboBox columns = new ToolStripComboBox();
        private readonly ToolStripButton discard = new ToolStripButton();

        /// <summary>
        /// Items run text field, column choice, Find, &lt;, &gt; and X. In the text field, Enter
        /// raises Find, and Down raises StealFocusRequest when it has a listener.
        /// </summary>
        public SearchBar()
        {
            columns.DropDownStyle = ComboBoxStyle.DropDownList;
            Items.Add(findText);
            Items.Add(columns);
            ToolStripButton find = new ToolStripButton("Find");
            find.Click += delegate { Raise(FindOperation.Find); };
            ToolStripButton next = new ToolStripButton(">");
            next.Click += delegate { Raise(FindOperation.FindNext); };
            ToolStripButton previous = new ToolStripButton("<");
            previous.Click += delegate { Raise(FindOperation.FindPrevious); };
            discard.Text = "X";
            discard.Click += delegate { Raise(FindOperation.Discard); };
            Items.Add(find);
            Items.Add(previous);
            Items.Add(next);
            Items.Add(discard);
            findText.TextChanged += delegate { if (FindTextChanged != null) FindTextChanged(this, EventArgs.Empty); };
            columns.SelectedIndexChanged += delegate { if (SelectedColumnChanged != null) SelectedColumnChanged(this, EventArgs.Empty); };
            findText.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) Raise(FindOperation.Find); else if (e.KeyCode == Keys.Down && StealFocusRequest != null) StealFocusRequest(this, EventArgs.Empty); };
        }

        public event EventHandler<FindOperationEventArgs> FindOperationRequested;
        public event EventHandler<EventArgs> FindTextChanged;
        public event EventHandler<EventArgs> SelectedColumnChanged;
        public event EventHandler<EventArgs> StealFocusRequest;

        public Control Control
        {
            get { return this; }
        }

        public string FindText
        {
            get { return findText.Text; }
        }

        public ColumnInfo SelectedColumn
        {
            // Null while no column is selected.
            get { return columns.SelectedItem as ColumnInfo; }
        }

        public void SetColumns(IEnumerable<ColumnInfo> infos)
        {
            columns.Items.Clear();
            foreach (ColumnInfo info in infos)
            {
                columns.Items.Add(info);
            }
            // Selecting the first column raises SelectedColumnChanged; an empty list leaves
            // nothing selected.
            if (columns.Items.Count > 0)
            {
                columns.SelectedIndex = 0;
            }
        }

        public void FocusFindTextControl()
        {
            findText.Focus();
        }

        public void EnableDiscardButton(bool enable)
        {
            discard.Enabled = enable;
        }

        private void Raise(FindOperation operation)
        {
            // With no listener, the button press has no effect.
            if (FindOperationRequested != null)
            {
                FindOperationRequested(this, new FindOperationEventArgs(operation));
            }
        }
    }
}
