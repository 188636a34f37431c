// Base of the list documents (ListDocBox, ListDocTree): the node hierarchy, selection, visible order,
// the attached views and update control.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Torvodex.ListControls.Common;

namespace Torvodex.ListControls
{
	/// <summary>Callback of a document (set by the owner of the document): selection and node edits.</summary>
	public interface IEventCallback
	{
		void SelectionChanged(ITreeNode newNode);
		bool NodeAdding(ITreeNodeExt2 sourceNode, out ITreeItemData itemData, out ITreeNodeExt2 newParentNode);
		void NodeEdited(ITreeNodeExt2 node, int columnID);
		bool NodeDeleting(ITreeNodeExt2 node, ref bool recursive);
		void NodeDeleted(ITreeNodeExt2 node);
	}

	/// <summary>How a document orders its nodes.</summary>
	public enum SortMode { ModeInOrder, Ascending, Descending }

	/// <summary>Callback for column sorting and sizing.</summary>
	public interface IEventCallbackExt : IEventCallback
	{
		void ColumnSorting(int columnID, out bool process);
		void ColumnSorted(int columnID, SortOrder order);
		void ColumnSizing(int columnID, out bool process);
		void ColumnSized(int columnID);
	}

	/// <summary>Common interface of the list documents.</summary>
	public interface IListBaseDocument
	{
		ITreeNode RootNode { get; }
		int Count { get; }
		int VisibleCount { get; }
		ITreeNodeCollection GetSelection();
		void RemoveAll();
		/// <summary>Drops the document's own error mark.</summary>
		void RemoveError();
		bool Update { get; set; }
	}

	/// <summary>Document of a multi-column list view.</summary>
	public interface IListBoxDocument : IListBaseDocument
	{
		int AddDataColumn(int id);
		void RemoveDataColumn(int columnId);
	}

	/// <summary>Document of a tree view.</summary>
	public interface IListTreeDocument : IListBoxDocument
	{ }

	/// <summary>The views attached to a document.</summary>
	public class ViewCollection : IEnumerable<ListViewBase>
	{
		private readonly List<ListViewBase> _views = new List<ListViewBase>();

		public ListViewBase First { get { return _views.FirstOrDefault(); } }
		public int Count { get { return _views.Count; } }
		public int IndexOf(object view) { return _views.IndexOf(view as ListViewBase); }
		internal void Add(ListViewBase view) { if (!_views.Contains(view)) _views.Add(view); }
		internal void Remove(ListViewBase view) { _views.Remove(view); }

		/// <summary>Lets the views refresh their tool bars after a change of the document.</summary>
		public void UpdateToolbar()
		{
			foreach (ListViewBase view in _views) view.Invalidate();
		}

		public IEnumerator<ListViewBase> GetEnumerator() { return _views.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return _views.GetEnumerator(); }
	}

	/// <summary>Base of the list documents.</summary>
	public abstract class ListDocBase : Component, IListBaseDocument
	{
		private readonly DocDataMode _docMode;
		private readonly ViewCollection _views = new ViewCollection();
		private ITreeNode _root;
		private SortOrder _sortOrder = SortOrder.None;
		private int _idCounter;
		private bool _update = true;

		protected ListDocBase(DocDataMode docMode)
		{
			_docMode = docMode;
			CreateRoot();
		}

		/// <summary>Creates the root node of the document.</summary>
		protected abstract void CreateRoot();

		public event EventHandler VisibleCountChanged;

		[Browsable(false)]
		public ITreeNode RootNode
		{
			get { return _root; }
			protected set { _root = value; }
		}

		[Browsable(false)]
		public DocDataMode DocMode { get { return _docMode; } }

		[Browsable(false)]
		public ViewCollection Views { get { return _views; } }

		[Browsable(false)]
		public IEventCallback EventCallback { get; set; }

		/// <summary>Same as EventCallback.</summary>
		[Browsable(false)]
		public IEventCallback Events
		{
			get { return EventCallback; }
			set { EventCallback = value; }
		}

		/// <summary>Number of nodes fetched at once in external mode (-1: all).</summary>
		[DefaultValue(-1)]
		public int DataBufferSize { get; set; } = -1;

		/// <summary>Whether children of hidden nodes are shown.</summary>
		[DefaultValue(false)]
		public bool ShowChildrensOfInvisibleNode { get; set; }

		/// <summary>Comparer that orders the nodes instead of their texts (null: by text).</summary>
		[Browsable(false)]
		public IComparer<ITreeNode> SortingComparer { get; set; }

		/// <summary>Sorting of the nodes: in insertion order or by the sort column.</summary>
		[DefaultValue(SortMode.ModeInOrder)]
		public SortMode SortingMode
		{
			get { return _sortOrder == SortOrder.Ascending ? SortMode.Ascending : (_sortOrder == SortOrder.Descending ? SortMode.Descending : SortMode.ModeInOrder); }
			set { SortingOrder = value == SortMode.Ascending ? SortOrder.Ascending : (value == SortMode.Descending ? SortOrder.Descending : SortOrder.None); }
		}

		/// <summary>Shows the message in the views while the document is empty.</summary>
		public void AddError(string text)
		{
			Error = new ErrorDescription(0, text, null);
			UpdateAllViews();
		}

		public void RemoveError()
		{
			Error = null;
			UpdateAllViews();
		}

		/// <summary>Whether changes are shown right away in the views.</summary>
		[Browsable(false)]
		public bool Update
		{
			get { return _update; }
			set
			{
				_update = value;
				if (value && (Dirty || DirtyOrder))
				{
					if (DirtyOrder || _sortOrder != SortOrder.None)
						((TreeNode)_root).SortChildNodes(true, false);
					Dirty = DirtyOrder = false;
					OnVisibleCountChanged();
				}
			}
		}

		internal bool Dirty { get; set; }
		internal bool DirtyOrder { get; set; }
		internal bool DragOut { get; set; }

		/// <summary>Current error shown by the views.</summary>
		internal ErrorDescription Error { get; set; }

		public virtual SortOrder SortingOrder
		{
			get { return _sortOrder; }
			set
			{
				_sortOrder = value;
				if (value != SortOrder.None && _root != null)
				{
					if (_update)
					{
						((TreeNode)_root).SortChildNodes(true, false);
						UpdateAllViews();
					}
					else DirtyOrder = true;
				}
			}
		}

		public virtual bool AllowNodeDraggingOut
		{
			get { return DragOut; }
			set { DragOut = value; }
		}

		/// <summary>All nodes below the root in depth-first order.</summary>
		internal IEnumerable<TreeNode> Nodes
		{
			get { return ((INode)_root).GetChilds(true).Cast<TreeNode>(); }
		}

		public int Count { get { return ((INode)_root).GetChilds(true).Count; } }

		public int VisibleCount
		{
			get
			{
				int count = 0;
				for (INode n = _root.GetNextNode(true, true); n != null; n = n.GetNextNode(true, true)) ++count;
				return count;
			}
		}

		internal int GenerateId()
		{
			return ++_idCounter;
		}

		internal void OnNodeAdded(TreeNode node)
		{
			if (node.ID > _idCounter) _idCounter = node.ID;
		}

		internal string GetSortText(TreeNode node)
		{
			ListDocBox box = this as ListDocBox;
			if (box != null && box.SortColumnID > 0 && node is TreeNodeExt)
				return ((TreeNodeExt)node).GetColumnText(box.SortColumnID);
			return node.Text ?? string.Empty;
		}

		internal void OnVisibleCountChanged()
		{
			if (!_update)
			{
				Dirty = true;
				return;
			}
			EventHandler h = VisibleCountChanged;
			if (h != null) h(this, EventArgs.Empty);
			UpdateAllViews();
		}

		public void RemoveAll()
		{
			_root.RemoveChilds(true);
		}

		public abstract bool AddNodesStructure(TreeItemData[] items);

		/// <summary>Removes the node of the given id with its children.</summary>
		public void RemoveNode(int id, bool notify)
		{
			ITreeNode node = GetNode(id);
			if (node == null) return;
			((TreeNode)node).Remove(notify);
		}

		public ITreeNode GetNode(int id)
		{
			return GetNode(n => n.ID == id);
		}

		public ITreeNode GetNode(Predicate<ITreeNode> match)
		{
			return Nodes.FirstOrDefault(n => match(n));
		}

		public ITreeNodeCollection GetSelection()
		{
			return GetSelection(null);
		}

		public ITreeNodeCollection GetSelection(IComparer<ITreeNode> comparer)
		{
			TreeNodeCollection col = new TreeNodeCollection(this, CollectionType.Selection);
			IEnumerable<ITreeNode> selected = Nodes.Where(n => n.Selected);
			if (comparer != null) selected = selected.OrderBy(n => n, comparer);
			foreach (ITreeNode n in selected) col.AddNode(n);
			return col;
		}

		public virtual ITreeNode SelectNode(int id)
		{
			return SelectNode(id, true, -1);
		}

		public ITreeNode SelectNode(int id, bool activate)
		{
			return SelectNode(id, activate, -1);
		}

		/// <summary>Tells the callback that the selection changed.</summary>
		internal void OnSelectionChanged(ITreeNode node)
		{
			if (EventCallback != null) EventCallback.SelectionChanged(node);
		}

		/// <summary>Deletes a node as the user asked: the callback may refuse; true when deleted.</summary>
		internal bool DeleteNode(ITreeNodeExt2 node)
		{
			bool recursive = true;
			if (EventCallback != null && !EventCallback.NodeDeleting(node, ref recursive)) return false;
			if (!recursive)
				foreach (TreeNode child in ((Node)node).ChildList.Cast<TreeNode>().ToList())
				{
					((Node)node).RemoveChild(child);
					((Node)node).ParentNode.InsertChild(child, node.Index);
				}
			((TreeNode)node).Remove(true);
			if (EventCallback != null) EventCallback.NodeDeleted(node);
			return true;
		}

		public virtual ITreeNode SelectNode(int id, bool activate, int columnID)
		{
			TreeNode node = GetNode(id) as TreeNode;
			if (node == null) return null;
			node.SelectNode(true, activate, true, columnID, null);
			return node;
		}

		/// <summary>Opens the parents of the node so that it is visible.</summary>
		public void EnsureNodeVisible(int id)
		{
			ITreeNode node = GetNode(id);
			for (ITreeNode p = node != null ? node.Parent : null; p != null && p != _root; p = p.Parent)
				((TreeNode)p).IsOpen = true;
			OnVisibleCountChanged();
		}

		public ITreeNode GetFirstVisibleNode(bool inverse)
		{
			return inverse ? GetLastVisibleNode(false) : _root.GetNextNode(true, true) as ITreeNode;
		}

		public ITreeNode GetLastVisibleNode(bool inverse)
		{
			if (inverse) return GetFirstVisibleNode(false);
			ITreeNode last = null;
			for (INode n = _root.GetNextNode(true, true); n != null; n = n.GetNextNode(true, true)) last = (ITreeNode)n;
			return last;
		}

		public ITreeNode GetNextVisibleNode(ITreeNode node, bool deep, bool inverse)
		{
			if (inverse) return ((Node)node).GetPreviousVisibleNode() as ITreeNode;
			return node.GetNextNode(true, deep) as ITreeNode;
		}

		public ITreeNode GetPreviousVisibleNode(ITreeNode node, bool deep, bool inverse)
		{
			if (inverse) return node.GetNextNode(true, deep) as ITreeNode;
			return ((Node)node).GetPreviousVisibleNode() as ITreeNode;
		}

		/// <summary>The visible node offset rows away (as far as there are rows).</summary>
		public ITreeNode GetVisibleNodeAtOffset(ITreeNode node, int offset, bool deep, bool inverse)
		{
			ITreeNode current = node;
			for (int i = 0; i < Math.Abs(offset); ++i)
			{
				ITreeNode next = offset > 0 ? GetNextVisibleNode(current, deep, inverse) : GetPreviousVisibleNode(current, deep, inverse);
				if (next == null) break;
				current = next;
			}
			return current;
		}

		/// <summary>count visible nodes from the visible index startIndex (or from start).</summary>
		public IEnumerable<ITreeNode> GetVisibleNodes(ITreeNode start, int count, int startIndex, bool inverse)
		{
			List<ITreeNode> result = new List<ITreeNode>();
			ITreeNode n = start ?? GetFirstVisibleNode(inverse);
			for (int i = 0; n != null && i < startIndex && start == null; ++i) n = GetNextVisibleNode(n, true, inverse);
			for (; n != null && result.Count < count; n = GetNextVisibleNode(n, true, inverse)) result.Add(n);
			return result;
		}

		internal void AttachView(ListViewBase view)
		{
			_views.Add(view);
		}

		internal void DetachView(ListViewBase view)
		{
			_views.Remove(view);
		}

		/// <summary>Notifies all the views that are attached to this document of changes.</summary>
		internal virtual void UpdateAllViews()
		{
			foreach (ListViewBase view in _views)
			{
				view.DirtyVisibleNodes = true;
				view.Invalidate();
			}
		}

		/// <summary>Text put into the drag data for the dragged nodes: one node text per line.</summary>
		internal virtual string GetDefaultDropData(ITreeNodeCollection nodes)
		{
			return string.Join("\n", nodes.Cast<ITreeNode>().Select(n => n.Text));
		}

		/// <summary>Starts dragging the selected nodes out of the view.</summary>
		public virtual void DragNodes(IDataObject data)
		{
			if (!DragOut) return;
			ListViewBase view = _views.First;
			if (view == null) return;
			if (data == null) data = new DataObject(DataFormats.Text, GetDefaultDropData(GetSelection()));
			view.DoDragDrop(data, DragDropEffects.Copy | DragDropEffects.Move);
		}
	}
}
