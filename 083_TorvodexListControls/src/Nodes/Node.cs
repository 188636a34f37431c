// Node model of the list controls: the base node, the tree nodes of the documents and their collections.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace Torvodex.ListControls
{
	/// <summary>Kind of a node collection.</summary>
	public enum CollectionType { ChildNodes, FoundNodes, Selection }

	/// <summary>Base of all nodes: the hierarchy and its visible order.</summary>
	public abstract class Node : INode
	{
		/// <summary>
		/// Sibling order of the children; GetNextNode and GetPreviousVisibleNode walk it, so it is
		/// also the display order.
		/// </summary>
		private readonly List<Node> _childs = new List<Node>();
		private Node _parent;
		/// <summary>
		/// New nodes start visible, selectable and closed.
		/// </summary>
		private NodeStateBits _flags = NodeStateBits.bitVisible | NodeStateBits.bitSelectable;

		public int ID { get; set; }
		public INode Parent { get { return _parent; } }
		internal Node ParentNode { get { return _parent; } }
		internal List<Node> ChildList { get { return _childs; } }
		public int ChildCount { get { return _childs.Count; } }
		public int Index
		{
			get { return _parent == null ? 0 : _parent._childs.IndexOf(this); }
			set
			{
				// Out-of-range values and root nodes are ignored. The new index counts this node
				// itself: with children [A, B, C], setting B.Index to 2 removes B to give [A, C],
				// then inserts it at 2 to give [A, C, B].
				if (_parent == null || value < 0 || value >= _parent._childs.Count) return;
				_parent._childs.Remove(this);
				_parent._childs.Insert(value, this);
			}
		}

		public int Level
		{
			// The root is at level -1, so its direct children are at level 0.
			get { return _parent == null ? -1 : _parent.Level + 1; }
			set
			{
				// Moving out: the node follows the ancestor it leaves.
				while (Level > value && value >= 0 && _parent != null && _parent._parent != null)
				{
					// Each pass moves the node out one level, to just after the parent it leaves.
					// The loop stops when the target level is reached, or when the parent is the
					// root, so nodes never rise above level 0. Negative or deeper targets do
					// nothing.
					Node parent = _parent;
					parent.RemoveChild(this);
					// The parent's Index is read after the node has been removed from it, so the
					// node lands right after that parent; e.g. parent at index 3 puts the node at
					// 4.
					parent._parent.InsertChild(this, parent.Index + 1);
				}
			}
		}

		public bool Visible
		{
			get { return (_flags & NodeStateBits.bitVisible) != 0; }
			set { SetFlags(value ? NodeStateBits.bitVisible : 0, NodeStateBits.bitVisible); }
		}

		internal bool IsOpen
		{
			get { return (_flags & NodeStateBits.bitOpen) != 0; }
			set { SetFlags(value ? NodeStateBits.bitOpen : 0, NodeStateBits.bitOpen); }
		}

		public virtual bool IsSelectable
		{
			get { return (_flags & NodeStateBits.bitSelectable) != 0; }
			set { SetFlags(value ? NodeStateBits.bitSelectable : 0, NodeStateBits.bitSelectable); }
		}

		internal NodeStateBits Flags { get { return _flags; } }

		/// <summary>Sets the given bits and clears the bits of mask that are not set.</summary>
		public void SetFlags(NodeStateBits bits, NodeStateBits mask)
		{
			// Only bits in mask change; e.g. flags 0b0110, mask 0b0010, bits 0 gives 0b0100.
			_flags = (_flags & ~mask) | bits;
		}

		internal virtual void InsertChild(Node child, int index)
		{
			child._parent = this;
			// An index of -1 or beyond the end appends the child. The child is not removed from
			// any earlier parent here; MoveNode and the Level setter call RemoveChild first.
			if (index < 0 || index > _childs.Count) _childs.Add(child);
			else _childs.Insert(index, child);
		}

		internal virtual void RemoveChild(Node child)
		{
			_childs.Remove(child);
			child._parent = null;
		}

		/// <summary>Whether node lies below this node.</summary>
		public bool IsChildNode(object node)
		{
			// Starts at the node's parent, so a node is not its own child; anything that is not a
			// Node gives false.
			for (Node n = (node as Node) != null ? ((Node)node)._parent : null; n != null; n = n._parent)
				if (n == this) return true;
			return false;
		}

		/// <summary>The next node in depth-first order (only through open, visible nodes when visibleOnly).</summary>
		public INode GetNextNode(bool visibleOnly, bool deep)
		{
			// Children are entered only for a deep walk, and for a visibleOnly walk only when this
			// node is open or is the root, whose children are always shown; the first visible
			// child is the result.
			if (deep && _childs.Count > 0 && (!visibleOnly || IsOpen || _parent == null))
			{
				foreach (Node c in _childs)
					if (!visibleOnly || c.Visible) return c;
			}
			// Otherwise looks for the next visible sibling of this node, then of each ancestor in
			// turn; a non-deep walk checks only this node's own siblings. Past the last node the
			// result is null.
			for (Node n = this; n._parent != null; n = n._parent)
			{
				List<Node> sib = n._parent._childs;
				for (int i = sib.IndexOf(n) + 1; i < sib.Count; ++i)
					if (!visibleOnly || sib[i].Visible) return sib[i];
				if (!deep) break;
			}
			return null;
		}

		/// <summary>The previous node in visible order.</summary>
		internal Node GetPreviousVisibleNode()
		{
			// Takes the nearest visible earlier sibling and descends through its last visible
			// child while each node on the way is open, which gives its last shown descendant.
			// Without such a sibling the result is the parent, or null when the parent is the
			// root.
			if (_parent == null) return null;
			List<Node> sib = _parent._childs;
			for (int i = sib.IndexOf(this) - 1; i >= 0; --i)
			{
				if (!sib[i].Visible) continue;
				Node n = sib[i];
				while (n.IsOpen && n._childs.Any(c => c.Visible))
					n = n._childs.Last(c => c.Visible);
				return n;
			}
			return _parent._parent == null ? null : _parent;
		}

		public INodeCollection GetChilds(bool deep)
		{
			NodeCollection col = new NodeCollection(CollectionType.ChildNodes);
			foreach (Node c in _childs)
			{
				col.AddNode(c);
				if (deep)
					foreach (INode d in c.GetChilds(true)) col.AddNode(d);
			}
			return col;
		}

		public INodeCollection GetChilds(int level)
		{
			NodeCollection col = new NodeCollection(CollectionType.ChildNodes);
			foreach (INode n in GetChilds(true))
				if (n.Level == level) col.AddNode(n);
			return col;
		}

		public INodeCollection GetChilds(bool deep, int from, int to)
		{
			NodeCollection col = new NodeCollection(CollectionType.ChildNodes);
			// from is inclusive and to exclusive, both clamped to the child list; e.g. from -2 to
			// 10 with 3 children takes children 0 to 2.
			for (int i = Math.Max(0, from); i < Math.Min(to, _childs.Count); ++i)
			{
				col.AddNode(_childs[i]);
				if (deep)
					foreach (INode d in _childs[i].GetChilds(true)) col.AddNode(d);
			}
			return col;
		}

		/// <summary>Opens the node and its children down to the given level.</summary>
		public void ExpandChildren(int level)
		{
			// Always opens this node, then recurses into children whose level is below the given
			// one; e.g. ExpandChildren(1) on the root opens the root and the level-0 nodes,
			// leaving their level-1 children closed.
			IsOpen = true;
			foreach (Node c in _childs)
				if (c.Level < level) c.ExpandChildren(level);
		}

		/// <summary>Index of this node among the visible nodes below root.</summary>
		public int GetVisibleIndex(Node root, bool inverse)
		{
			// Counts positions in visible order from the first visible node under root; a hidden
			// node, a node under a closed ancestor or a node outside root gives -1.
			int index = 0;
			for (INode n = root.GetNextNode(true, true); n != null; n = n.GetNextNode(true, true))
			{
				if (n == this) return index;
				++index;
			}
			return -1;
		}
	}

	/// <summary>A simple list of nodes.</summary>
	public class NodeCollection : INodeCollection, IEnumerable<ITreeNode>
	{
		protected readonly List<INode> _nodes = new List<INode>();

		public NodeCollection(CollectionType type)
		{
			Type = type;
		}

		public CollectionType Type { get; private set; }
		public int Count { get { return _nodes.Count; } }

		public void AddNode(INode node)
		{
			// Duplicates are skipped, so a node appears at most once.
			if (!_nodes.Contains(node)) _nodes.Add(node);
		}

		public void RemoveNode(INode node)
		{
			_nodes.Remove(node);
		}

		public INode GetNode(int id)
		{
			// First node with that ID, or null when none matches.
			return _nodes.FirstOrDefault(n => n.ID == id);
		}

		public ITreeNode this[int index] { get { return (ITreeNode)_nodes[index]; } }

		public IEnumerator GetEnumerator() { return _nodes.GetEnumerator(); }
		/// <summary>
		/// Generic enumeration yields only ITreeNode entries, while the non-generic enumerator
		/// yields every stored node.
		/// </summary>
		IEnumerator<ITreeNode> IEnumerable<ITreeNode>.GetEnumerator() { return _nodes.OfType<ITreeNode>().GetEnumerator(); }
	}

	/// <summary>A collection of tree nodes of one document (selection, found nodes).</summary>
	public class TreeNodeCollection : NodeCollection, ITreeNodeCollection
	{
		private readonly ListDocBase _document;

		public TreeNodeCollection(ListDocBase document, CollectionType type)
			: base(type)
		{
			_document = document;
		}

		public ITreeNode this[int index] { get { return (ITreeNode)_nodes[index]; } }

		public ITreeNode ActiveNode
		{
			// First active node in the collection, or null when none is active.
			get { return _nodes.OfType<ITreeNode>().FirstOrDefault(n => n.Active); }
		}

		public bool Selected
		{
			set
			{
				// Loops over a copy of the list, so the loop keeps working if a node's Selected
				// setter changes this collection.
				foreach (ITreeNode n in _nodes.OfType<ITreeNode>().ToList()) n.Selected = value;
			}
		}

		public bool Contains(ITreeNode node) { return _nodes.Contains(node); }
	}
}
