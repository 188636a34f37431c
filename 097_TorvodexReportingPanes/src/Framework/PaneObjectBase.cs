using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Torvodex.ListControls;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.Panes.Resources;

namespace Torvodex.Reporting.Panes
{
	/// <summary>Which icon of a node is asked for.</summary>
	public enum IconType
	{
		Standard,
		Opened
	}

	/// <summary>Whether a pane object handled a view command itself.</summary>
	public enum ListViewCommands
	{
		NotProcessed,
		Processed
	}

	/// <summary>The commands of the pane objects' context menus and toolbars.</summary>
	public enum CommandIndexes
	{
		None,
		Open,
		Refresh,
		Properties
	}

	/// <summary>An entry of a context menu or toolbar; Command None is a separator.</summary>
	public class CommandItem
	{
		public CommandItem(string text, CommandIndexes command, int image, Keys shortcut)
		{
			Text = text;
			Command = command;
			Image = image;
			Shortcut = shortcut;
		}

		public string Text { get; private set; }
		public CommandIndexes Command { get; private set; }
		public int Image { get; private set; }
		public Keys Shortcut { get; private set; }
	}

	public class CommandItems : List<CommandItem>
	{
	}

	/// <summary>Fills the context menu entries of a pane object.</summary>
	public class MenuBuilder
	{
		private CommandItems items;

		public CommandItems CreateContainer()
		{
			this.items = new CommandItems();
			return this.items;
		}

		public void AddItem(string text, CommandIndexes command, int image)
		{
			this.items.Add(new CommandItem(text, command, image, Keys.None));
		}

		public void AddItem(string text, CommandIndexes command, Images image, Keys shortcut)
		{
			this.items.Add(new CommandItem(text, command, (int)image, shortcut));
		}

		public void AddSeparator()
		{
			this.items.Add(new CommandItem(null, CommandIndexes.None, -1, Keys.None));
		}
	}

	/// <summary>Fills the toolbar entries of a pane object.</summary>
	public class ToolbarBuilder : MenuBuilder
	{
	}

	/// <summary>
	/// An object shown as a node of a pane: it fills its children when its branch opens, answers
	/// drag-and-drop formats, and handles the commands of its menu and toolbar.
	/// </summary>
	public abstract class PaneObjectBase
	{
		private readonly PaneDocument document;
		private bool filled;
		protected ITreeNode m_treeNode;
		protected CommandItems _contextMenuItems;
		protected CommandItems _toolbarItems;

		protected PaneObjectBase(PaneDocument document)
		{
			this.document = document;
		}

		protected PaneObjectBase(PaneObjectBase parentPaneObject)
			: this(parentPaneObject.Document)
		{
		}

		public PaneDocument Document
		{
			get { return this.document; }
		}

		public IApplicationContext ApplicationContext
		{
			get { return this.document.ApplicationContext; }
		}

		public ITreeNode TreeNode
		{
			get { return this.m_treeNode; }
		}

		public abstract object Object { get; }

		public abstract string Name { get; }

		public virtual string Description
		{
			get { return this.Name; }
		}

		/// <summary>The pane's type number of the object (0: none).</summary>
		public virtual int ObjectType
		{
			get { return 0; }
		}

		/// <summary>Whether the node has a branch to open.</summary>
		protected virtual bool HasChildren
		{
			get { return true; }
		}

		public abstract int CompareTo(PaneObjectBase paneObjectBase);

		public virtual bool GetDataPresent(string format)
		{
			return this.GetDataPresent(format, false);
		}

		public virtual bool GetDataPresent(string format, bool autoConvert)
		{
			return false;
		}

		public virtual string[] GetFormats()
		{
			return this.GetFormats(false);
		}

		public virtual string[] GetFormats(bool autoConvert)
		{
			return new string[0];
		}

		public virtual object GetData(string format)
		{
			return this.GetData(format, false);
		}

		public virtual object GetData(string format, bool autoConvert)
		{
			return null;
		}

		internal IEnumerator GetContextMenuItems()
		{
			return this.ContextMenuItems;
		}

		/// <summary>Runs a menu or toolbar command of the node; false where the object does not handle it.</summary>
		public bool ExecuteCommand(CommandIndexes cmdID, int position)
		{
			return this.OnCommand(cmdID, position);
		}

		/// <summary>Reads the children again: the old ones go, an open branch is filled anew.</summary>
		public virtual void Refresh()
		{
			if (this.m_treeNode == null)
				return;
			this.RemoveChildren();
			this.m_treeNode.Text = this.Name;
			this.filled = false;
			if (this.m_treeNode.Opened && !this.Fill())
				this.m_treeNode.Opened = false;
		}

		protected virtual int GetNodeIconIndex(IconType icon)
		{
			return -1;
		}

		protected virtual ListViewCommands OnNodeDoubleClick()
		{
			return ListViewCommands.NotProcessed;
		}

		/// <summary>Adds the children of the branch; false keeps the branch closed.</summary>
		protected virtual bool OnBranchOpening()
		{
			return true;
		}

		protected virtual bool OnCommand(CommandIndexes cmdID, int position)
		{
			return false;
		}

		protected virtual IEnumerator ContextMenuItems
		{
			get { return new CommandItem[0].GetEnumerator(); }
		}

		protected virtual IEnumerator ToolbarItems
		{
			get { return new CommandItem[0].GetEnumerator(); }
		}

		/// <summary>Detaches the object from the events of what it shows.</summary>
		protected virtual void UnsubscribeEvents()
		{
		}

		/// <summary>Fills the branch and opens the node; false where the branch stays closed.</summary>
		protected bool OpenNode()
		{
			if (!this.Fill())
				return false;
			this.m_treeNode.Opened = true;
			return true;
		}

		protected PaneObjectBase AddChild(PaneObjectBase child)
		{
			child.Attach(this.m_treeNode);
			return child;
		}

		protected static void AddDefaultToolbarItems(ToolbarBuilder toolbarBuilder, bool properties)
		{
			toolbarBuilder.AddItem(Strings.MI_Refresh, CommandIndexes.Refresh, Images.Refresh, Keys.F5);
			if (properties)
				toolbarBuilder.AddItem(Strings.MI_Properties, CommandIndexes.Properties, -1);
		}

		internal void Attach(ITreeNode parent)
		{
			this.m_treeNode = parent.AddChild(this.Name, this.HasChildren, this.GetNodeIconIndex(IconType.Standard), this.Object);
			this.m_treeNode.OpenedIcon = this.GetNodeIconIndex(IconType.Opened);
			this.m_treeNode.Provider = this;
		}

		/// <summary>Fills the branch of the node once; false where the object keeps it closed.</summary>
		internal static bool Open(ITreeNode node)
		{
			PaneObjectBase provider = node == null ? null : node.Provider as PaneObjectBase;
			return provider == null || provider.Fill();
		}

		internal ListViewCommands DoubleClick()
		{
			return this.OnNodeDoubleClick();
		}

		/// <summary>Removes the child nodes, each child first detached from its events.</summary>
		protected void RemoveChildren()
		{
			List<PaneObjectBase> children = new List<PaneObjectBase>();
			foreach (ITreeNode child in this.m_treeNode.GetChilds(true))
				if (child.Provider is PaneObjectBase)
					children.Add((PaneObjectBase)child.Provider);
			foreach (PaneObjectBase child in children)
				child.UnsubscribeEvents();
			this.m_treeNode.RemoveChilds(true);
		}

		private bool Fill()
		{
			if (!this.filled)
				this.filled = this.OnBranchOpening();
			return this.filled;
		}
	}
}
