using System;
using System.Collections;
using System.Windows.Forms;
using Torvodex.ListControls;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.Panes
{
	/// <summary>The tree document of a pane; each node's provider is a pane object.</summary>
	public abstract class PaneDocument : ListDocTree
	{
		private readonly Pane parentPane;

		protected PaneDocument(Pane parentPane)
		{
			this.parentPane = parentPane;
		}

		public Pane ParentPane
		{
			get { return this.parentPane; }
		}

		public IApplicationContext ApplicationContext
		{
			get { return this.parentPane.ApplicationContext; }
		}

		/// <summary>The pane object of the active (else the first) selected node.</summary>
		public PaneObjectBase SelectedObject
		{
			get
			{
				ITreeNodeCollection selection = this.GetSelection();
				ITreeNode node = selection.ActiveNode;
				if (node == null && selection.Count > 0)
					node = selection[0];
				return node == null ? null : node.Provider as PaneObjectBase;
			}
		}

		/// <summary>Selects the node that shows the object; false where no node shows it.</summary>
		public bool Select(object data)
		{
			ITreeNode node = this.GetNode(n => n.Provider is PaneObjectBase && ((PaneObjectBase)n.Provider).Object == data);
			if (node == null)
				return false;
			this.EnsureNodeVisible(node.ID);
			this.SelectNode(node.ID, true);
			return true;
		}
	}

	public abstract class PaneDocument<T> : PaneDocument
	{
		protected PaneDocument(Pane parentPane)
			: base(parentPane)
		{
		}
	}

	/// <summary>The list view of a pane: opening a branch and double-clicking a node go to its pane object.</summary>
	public class PaneView<T> : ListViewTree
	{
		public PaneView(PaneDocument<T> document)
			: base(document)
		{
			this.BranchOpening += (sender, e) => e.Cancel = !PaneObjectBase.Open(e.Node);
		}

		/// <summary>The tree view toggles a parent node itself; the pane object then handles the double click.</summary>
		protected override void OnDoubleClick(EventArgs e)
		{
			base.OnDoubleClick(e);
			PaneDocument document = this.UsedDocument as PaneDocument;
			PaneObjectBase node = document == null ? null : document.SelectedObject;
			if (node != null)
				node.DoubleClick();
		}

		/// <summary>A right click opens the context menu of the selected pane object.</summary>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			PaneDocument document = this.UsedDocument as PaneDocument;
			PaneObjectBase node = document == null ? null : document.SelectedObject;
			if (e.Button != MouseButtons.Right || node == null)
				return;
			ContextMenuStrip menu = new ContextMenuStrip();
			IEnumerator items = node.GetContextMenuItems();
			while (items.MoveNext())
			{
				CommandItem item = (CommandItem)items.Current;
				if (item.Command == CommandIndexes.None)
				{
					menu.Items.Add(new ToolStripSeparator());
					continue;
				}
				ToolStripMenuItem menuItem = new ToolStripMenuItem(item.Text);
				menuItem.ShortcutKeys = item.Shortcut;
				menuItem.Click += (sender, args) => node.ExecuteCommand(item.Command, 0);
				menu.Items.Add(menuItem);
			}
			menu.Show(this, e.Location);
		}
	}

	public static class PaneNodes
	{
		/// <summary>Adds a node for the pane object under this node.</summary>
		public static PaneObjectBase AddChild(this ITreeNode parent, PaneObjectBase child)
		{
			child.Attach(parent);
			return child;
		}
	}
}
