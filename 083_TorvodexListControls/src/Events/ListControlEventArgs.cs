// Event data of the list views.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Torvodex.ListControls
{
	/// <summary>A node event of a view.</summary>
	public class ListControlEventArgs : EventArgs
	{
		public ListControlEventArgs(ITreeNode node, ClickArea clickArea)
		{
			Node = node;
			ClickArea = clickArea;
		}

		public ITreeNode Node { get; private set; }
		public ClickArea ClickArea { get; private set; }
	}

	/// <summary>A node event that a handler can cancel.</summary>
	public class ListControlCancelEventArgs : CancelEventArgs
	{
		public ListControlCancelEventArgs(ITreeNode node)
		{
			Node = node;
		}

		public ITreeNode Node { get; private set; }

		/// <summary>Same as Cancel.</summary>
		public bool CancelAction
		{
			get { return Cancel; }
			set { Cancel = value; }
		}
	}

	/// <summary>A selection change that a handler can cancel.</summary>
	public class ListControlSelectionChangingEventArgs : ListControlCancelEventArgs
	{
		public ListControlSelectionChangingEventArgs(ITreeNode node, int columnID)
			: base(node)
		{
			ColumnID = columnID;
		}

		public int ColumnID { get; private set; }
	}

	/// <summary>Nodes dragged out of a view.</summary>
	public class ListControlDragEventArgs : EventArgs
	{
		public ListControlDragEventArgs(ITreeNodeCollection nodes, IDataObject data)
		{
			DragDropNodes = nodes;
			DragDropData = data;
		}

		public ITreeNodeCollection DragDropNodes { get; private set; }
		public IDataObject DragDropData { get; set; }
	}

	/// <summary>Asks for the tool tip of a node.</summary>
	public class ListControlToolTipEventArgs : EventArgs
	{
		public ListControlToolTipEventArgs(ITreeNode node, int columnID)
		{
			Node = node;
			ColumnID = columnID;
		}

		public ITreeNode Node { get; private set; }
		public int ColumnID { get; private set; }
		public string ToolTip { get; set; }
	}

	/// <summary>Return, Escape or Tab on the active node; DefaultAction false lets the list use the key.</summary>
	public class ListControlSpecialKeyDownEventArgs : EventArgs
	{
		public ListControlSpecialKeyDownEventArgs(ITreeNodeExt2 node, int columnID, Keys keyCode)
		{
			Node = node;
			ColumnID = columnID;
			KeyCode = keyCode;
			DefaultAction = true;
		}

		public ITreeNodeExt2 Node { get; private set; }
		public int ColumnID { get; private set; }
		public Keys KeyCode { get; private set; }
		public bool DefaultAction { get; set; }
	}
}
