// Node model of the list controls: the tree nodes held by ListDocBase/ListDocBox/ListDocTree.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Torvodex.ListControls.Styles;

namespace Torvodex.ListControls
{
	/// <summary>A node of a list document: text, icons, state and user data.</summary>
	public class TreeNode : Node, ITreeNode
	{
		private readonly ListDocBase _document;
		private bool _deleted;
		private bool _active;
		private bool _selected;
		private bool _disabled;

		public TreeNode(ListDocBase document)
		{
			_document = document;
			// All four icon indices start at -1.
			StandardIcon = OpenedIcon = HighlightIcon = OpenedHighlightIcon = -1;
		}

		public ListDocBase Document { get { return _document; } }
		public string Text { get; set; }
		public object UserData { get; set; }
		public object Provider { get; set; }
		public string ToolTip { get; set; }
		public int StandardIcon { get; set; }
		public int OpenedIcon { get; set; }
		public int HighlightIcon { get; set; }
		public int OpenedHighlightIcon { get; set; }
		public CheckboxState CheckState { get; set; }
		public bool HasCheckBox { get; set; }
		public bool CheckBoxDisabled { get; set; }

		ITreeNode ITreeNode.Parent { get { return ParentNode as ITreeNode; } }
		public ITreeNode this[int index] { get { return (ITreeNode)ChildList[index]; } }

		public bool IsParent
		{
			// A node with children reports true even when the flag is cleared, so setting false
			// only affects nodes without children.
			get { return (Flags & NodeStateBits.bitParent) != 0 || ChildCount > 0; }
			set { SetFlags(value ? NodeStateBits.bitParent : 0, NodeStateBits.bitParent); }
		}

		public bool Opened
		{
			get { return IsOpen; }
			set
			{
				// Setting the current state does nothing and notifies nobody.
				if (IsOpen == value) return;
				// The views of the document may fill the branch first, or keep it closed.
				if (value && _document != null)
				{
					// Only opening is asked for: every view of the document sees the same event
					// args, and if any of them sets Cancel, the node stays closed. Closing is
					// never asked.
					ListControlCancelEventArgs e = new ListControlCancelEventArgs(this);
					foreach (ListViewBase view in _document.Views) view.OnBranchOpening(e);
					if (e.Cancel) return;
				}
				IsOpen = value;
				// The document hears about every real open or close, because the number of visible
				// rows changes.
				if (_document != null) _document.OnVisibleCountChanged();
			}
		}

		public bool Disabled
		{
			get { return _disabled; }
			set { _disabled = value; }
		}

		public bool Selected
		{
			get { return _selected; }
			// A node that is not selectable stores false even when set to true.
			set { _selected = value && IsSelectable; }
		}

		public bool Active
		{
			get { return _active; }
			set
			{
				if (value && _document != null)
				{
					// Keeps at most one active node per document: the previous one is cleared
					// through its field rather than its setter. Setting false just clears this
					// node.
					ITreeNode old = _document.GetNode(n => n.Active);
					if (old != null && old != this) ((TreeNode)old)._active = false;
				}
				_active = value;
			}
		}

		internal bool IsDeleted()
		{
			return _deleted;
		}

		/// <summary>
		/// The column ID is not used at this level; a disabled node counts as disabled in every
		/// column.
		/// </summary>
		internal virtual bool IsEnabled(int columnID)
		{
			return !_disabled;
		}

		internal bool CanSelectNode(ListViewBase view, int columnID)
		{
			return IsSelectable && IsEnabled(columnID);
		}

		/// <summary>
		/// The base node ignores columns: its selection is all or nothing.
		/// </summary>
		internal virtual bool IsSelected(int[] columns, bool all, bool ignoreActive)
		{
			return _selected;
		}

		internal virtual bool SelectNode(bool add, bool makeActive, bool notify, int columnID, ListViewBase view)
		{
			return SelectNode(add, makeActive, notify, new[] { columnID }, view);
		}

		internal virtual bool SelectNode(bool add, bool makeActive, bool notify, int[] columns, ListViewBase view)
		{
			// Fails without change when the node is not selectable. makeActive goes through the
			// Active setter, so it takes the active state from any other node of the document.
			if (!IsSelectable) return false;
			_selected = true;
			if (makeActive) Active = true;
			return true;
		}

		internal virtual bool DeselectNode(bool notify, int columnID)
		{
			return DeselectNode(notify, new[] { columnID }, null);
		}

		internal virtual bool DeselectNode(bool notify, int[] columns, ListViewBase view)
		{
			// Deselecting also drops the active state.
			_selected = false;
			_active = false;
			return true;
		}

		internal int GetTextWidth(Graphics g, VisualStyle style, ListViewBase.DrawInfo info)
		{
			return style.GetTextWidth(Text, info);
		}

		/// <summary>Creates a child node of the same kind as this node.</summary>
		protected virtual TreeNode CreateNode()
		{
			// Subclasses override this, so AddChild creates children of the same node class as
			// their parent.
			return new TreeNode(_document);
		}

		public ITreeNode AddChild(string text, bool isParent, int icon, object userData)
		{
			TreeNode node = CreateNode();
			node.Text = text;
			node.IsParent = isParent;
			node.StandardIcon = icon;
			node.UserData = userData;
			return AddNode(node);
		}

		public ITreeNode AddChild(TreeItem item, int level)
		{
			TreeNode node = CreateNode();
			item.Apply(node);
			return AddNode(node);
		}

		internal TreeNode AddNode(TreeNode node)
		{
			if (_document != null)
			{
				// The document assigns the ID and is told about the node before the node is linked
				// under this parent.
				node.ID = _document.GenerateId();
				_document.OnNodeAdded(node);
			}
			InsertChild(node, -1);
			// With a sort order set, all children of this node are re-sorted, not only the new
			// one; the sort does not go deeper.
			if (_document != null && _document.SortingOrder != SortOrder.None)
				SortChildNodes(false, false);
			if (_document != null) _document.OnVisibleCountChanged();
			return node;
		}

		public void RemoveChilds(bool notify)
		{
			// Works on a copy, because each child's Remove changes ChildList. The children are
			// removed without notifying, and one notification follows at the end when asked for.
			foreach (TreeNode child in ChildList.Cast<TreeNode>().ToList())
				child.Remove(false);
			if (notify && _document != null) _document.OnVisibleCountChanged();
		}

		public void MoveNode(ITreeNode newParent, int index)
		{
			// newParent must be a Node. The node is detached and inserted as it is: there is no
			// re-sort and no document notification, and an index of -1 or beyond the end appends
			// it.
			Node target = (Node)newParent;
			if (ParentNode != null) ParentNode.RemoveChild(this);
			target.InsertChild(this, index);
		}

		public IEnumerator<ITreeNode> GetEnumerator()
		{
			// Enumerates a copy of the children, so they can be added or removed during the loop.
			return ChildList.OfType<ITreeNode>().ToList().GetEnumerator();
		}

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		public void Remove()
		{
			Remove(true);
		}

		internal void Remove(bool notify)
		{
			// Removes the whole subtree first, then detaches this node and marks it deleted. Its
			// selected and active flags are cleared directly, without touching other nodes.
			RemoveChilds(false);
			if (ParentNode != null) ParentNode.RemoveChild(this);
			_deleted = true;
			_selected = _active = false;
			if (notify && _document != null) _document.OnVisibleCountChanged();
		}

		public void CollapseChildren()
		{
			// Descendants are closed through IsOpen, which fires no events; only this node goes
			// through Opened, which notifies the document if it was open.
			foreach (TreeNode n in GetChilds(true).Cast<TreeNode>()) n.IsOpen = false;
			Opened = false;
		}

		/// <summary>Sorts the child nodes by the document's sort column and order.</summary>
		public void SortChildNodes(bool deep, bool notify)
		{
			if (_document == null || _document.SortingOrder == SortOrder.None) return;
			// Uses the document's comparer on the nodes when one is set, otherwise the document's
			// sort text compared ignoring case. OrderBy keeps equal items in their order, and the
			// later Reverse for Descending also reverses the order of equal items.
			List<Node> sorted = _document.SortingComparer != null
				? ChildList.OrderBy(n => (ITreeNode)n, _document.SortingComparer).ToList()
				: ChildList.OrderBy(n => _document.GetSortText((TreeNode)n), StringComparer.CurrentCultureIgnoreCase).ToList();
			if (_document.SortingOrder == SortOrder.Descending) sorted.Reverse();
			ChildList.Clear();
			// Refills the same list instance, so references to ChildList stay valid.
			ChildList.AddRange(sorted);
			if (deep)
				foreach (TreeNode c in sorted) c.SortChildNodes(true, false);
		}
	}

	/// <summary>A node with data columns (ListDocBox).</summary>
	public class TreeNodeExt : TreeNode, ITreeNodeExt
	{
		/// <summary>
		/// Column text by column ID; columns that were never set read as empty.
		/// </summary>
		private readonly Dictionary<int, string> _texts = new Dictionary<int, string>();
		/// <summary>
		/// IDs of the columns whose text comes from the parent node.
		/// </summary>
		private readonly HashSet<int> _inherited = new HashSet<int>();
		/// <summary>
		/// One state value per registered view, maintained by AddNodeFlags and RemoveNodeFlags.
		/// </summary>
		private readonly List<int> _viewFlags = new List<int>();

		public TreeNodeExt(ListDocBase document)
			: base(document)
		{ }

		protected override TreeNode CreateNode()
		{
			return new TreeNodeExt(Document);
		}

		internal IEnumerable<int> ColumnIDs
		{
			// In a ListDocBox the document's column list decides which columns exist and their
			// order; otherwise the IDs of the texts stored so far are used.
			get { return Document is ListDocBox ? ((ListDocBox)Document).ColumnIDs.Cast<int>() : _texts.Keys; }
		}

		public ITreeNodeExt AddChild(string text, string[] columnTexts, bool isParent, int icon, object userData)
		{
			// The base AddChild creates the child through CreateNode, so it is a TreeNodeExt and
			// the cast holds.
			TreeNodeExt node = (TreeNodeExt)AddChild(text, isParent, icon, userData);
			if (columnTexts != null) node.SetColumnsText(columnTexts);
			return node;
		}

		public string GetColumnText(int columnID)
		{
			// An inherited column reads the parent's text, and keeps going up while the parents
			// inherit too; the text stored on this node is then ignored.
			if (_inherited.Contains(columnID) && ParentNode is TreeNodeExt)
				return ((TreeNodeExt)ParentNode).GetColumnText(columnID);
			string text;
			return _texts.TryGetValue(columnID, out text) ? text : string.Empty;
		}

		public void SetColumnText(int columnID, string text)
		{
			_texts[columnID] = text;
		}

		public string[] GetColumnsText()
		{
			return ColumnIDs.Select(GetColumnText).ToArray();
		}

		public void SetColumnsText(string[] texts)
		{
			int i = 0;
			// Texts are assigned in column order. Extra texts are ignored, and with fewer texts
			// than columns the remaining columns keep their old values; e.g. 3 columns and ["a",
			// "b"] leave the third column unchanged.
			foreach (int id in ColumnIDs)
			{
				if (i >= texts.Length) break;
				_texts[id] = texts[i++];
			}
		}

		public void SetColumnInheritation(bool inherit)
		{
			foreach (int id in ColumnIDs) SetColumnInheritation(id, inherit);
		}

		public void SetColumnInheritation(int columnID, bool inherit)
		{
			if (inherit) _inherited.Add(columnID);
			else _inherited.Remove(columnID);
		}

		internal void AddColumn(int id)
		{
			_texts[id] = string.Empty;
		}

		internal void RemoveColumn(int id, int index)
		{
			_texts.Remove(id);
			_inherited.Remove(id);
		}

		/// <summary>Adds the state slot of a registered view (flag: -2 none, -1 primary, else the view to copy).</summary>
		internal void AddNodeFlags(int flag)
		{
			// A flag that indexes an existing slot copies that slot; -1 copies this node's own
			// flags; any other value, such as -2 or an index past the end, adds 0. E.g. slots [5,
			// 7] with flag 1 become [5, 7, 7].
			_viewFlags.Add(flag >= 0 && flag < _viewFlags.Count ? _viewFlags[flag] : (flag == -1 ? (int)Flags : 0));
		}

		internal void RemoveNodeFlags(int index)
		{
			// Out-of-range indices are ignored.
			if (index >= 0 && index < _viewFlags.Count) _viewFlags.RemoveAt(index);
		}
	}

	/// <summary>A node with data columns, sub-controls, column selection and errors (ListDocTree).</summary>
	public class TreeNodeExt2 : TreeNodeExt, ITreeNodeExt2
	{
		/// <summary>
		/// Columns without an entry are Text columns.
		/// </summary>
		private readonly Dictionary<int, ColumnType> _types = new Dictionary<int, ColumnType>();
		/// <summary>
		/// Check state per CheckBox column; missing entries read as unchecked.
		/// </summary>
		private readonly Dictionary<int, bool> _checked = new Dictionary<int, bool>();
		private readonly Dictionary<int, List<object>> _comboItems = new Dictionary<int, List<object>>();
		private readonly Dictionary<int, object> _comboSelected = new Dictionary<int, object>();
		private readonly Dictionary<int, SubControlData> _subControls = new Dictionary<int, SubControlData>();
		/// <summary>
		/// Column IDs selected in this node; SelectNode records only IDs above 0.
		/// </summary>
		private readonly List<int> _selectedColumns = new List<int>();
		private readonly List<ErrorDescription> _errors = new List<ErrorDescription>();

		public TreeNodeExt2(ListDocBase document)
			: base(document)
		{
			ItemColor = SystemColors.WindowText;
		}

		protected override TreeNode CreateNode()
		{
			return new TreeNodeExt2(Document);
		}

		public Color ItemColor { get; set; }
		public IList<int> SelectedColumns { get { return _selectedColumns; } }
		internal IList<ErrorDescription> Errors { get { return _errors; } }
		public bool HasErrors { get { return _errors.Count > 0; } }

		public ITreeNodeExt2 AddChild(string text, string[] columnTexts, ColumnType[] types, bool isParent, int icon, object userData)
		{
			// Types are applied in column order, like the texts; surplus types are ignored.
			TreeNodeExt2 node = (TreeNodeExt2)AddChild(text, columnTexts, isParent, icon, userData);
			if (types != null)
			{
				int i = 0;
				foreach (int id in node.ColumnIDs)
				{
					if (i >= types.Length) break;
					node.SetColumnType(id, types[i++]);
				}
			}
			return node;
		}

		public ColumnType GetColumnType(int columnID)
		{
			ColumnType type;
			return _types.TryGetValue(columnID, out type) ? type : ColumnType.Text;
		}

		public void SetColumnType(int columnID, ColumnType type)
		{
			_types[columnID] = type;
		}

		public FontStyle ItemFontStyle { get; set; }

		public void SetComboItems(int columnID, System.Collections.IEnumerable items)
		{
			// A null list stores an empty one; the items are copied into a new list.
			_comboItems[columnID] = items == null ? new List<object>() : items.Cast<object>().ToList();
		}

		public void SetComboSelectedItem(int columnID, object item)
		{
			_comboSelected[columnID] = item;
		}

		public object GetComboSelectedItem(int columnID)
		{
			object item;
			return _comboSelected.TryGetValue(columnID, out item) ? item : null;
		}

		public void RemoveErrors()
		{
			_errors.Clear();
		}

		public int ColumnCount
		{
			// Counted anew from ColumnIDs on every read.
			get { return ColumnIDs.Count(); }
		}

		public void SetCheckBoxCheck(int columnID, bool check)
		{
			_checked[columnID] = check;
		}

		public bool IsCheckBoxChecked(int columnID)
		{
			bool check;
			return _checked.TryGetValue(columnID, out check) && check;
		}

		internal void SetSubControl(int columnID, SubControlData data)
		{
			_subControls[columnID] = data;
		}

		internal override bool IsSelected(int[] columns, bool all, bool ignoreActive)
		{
			if (!Selected) return false;
			// With no columns given, or with -1 among them, the question is about the whole row.
			// Otherwise all asks whether every given column is selected and any whether at least
			// one is; e.g. selected [2, 3] and columns {2, 4} give false for all and true for any.
			if (columns == null || columns.Length == 0 || columns.Contains(-1)) return true;
			return all ? columns.All(_selectedColumns.Contains) : columns.Any(_selectedColumns.Contains);
		}

		internal override bool SelectNode(bool add, bool makeActive, bool notify, int[] columns, ListViewBase view)
		{
			if (!base.SelectNode(add, makeActive, notify, columns, view)) return false;
			// Without add the column set is replaced rather than extended. IDs of 0 or less, such
			// as -1 for the whole row, select the node but are not recorded as columns.
			if (!add) _selectedColumns.Clear();
			foreach (int c in columns)
				if (c > 0 && !_selectedColumns.Contains(c)) _selectedColumns.Add(c);
			return true;
		}

		internal override bool DeselectNode(bool notify, int[] columns, ListViewBase view)
		{
			// Null columns or -1 deselect the whole node. Otherwise only the given columns are
			// dropped, and the node itself is deselected once none is left; the result is true
			// either way.
			if (columns == null || columns.Contains(-1))
			{
				_selectedColumns.Clear();
				return base.DeselectNode(notify, columns, view);
			}
			foreach (int c in columns) _selectedColumns.Remove(c);
			if (_selectedColumns.Count == 0) base.DeselectNode(notify, columns, view);
			return true;
		}
	}
}
