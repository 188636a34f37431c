// Stand-in for Syncfusion Essential Studio's ASP.NET TreeView (Syncfusion.Web.UI.WebControls.Tools,
// commercial, not to be had): a plain server control that keeps the node tree and renders it as nested
// lists. Only the members the onVision web client uses.
using System;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Syncfusion.Web.UI.WebControls.Tools
{
	public enum TreeViewNodeExpandMode { ServerSide, ClientSide }

	/// <summary>A node of the tree.</summary>
	public class TreeViewNode
	{
		private readonly TreeViewNodeCollection m_Items;

		public TreeViewNode()
		{
			m_Items = new TreeViewNodeCollection(this);
			Selectable = true;
		}

		public string ID { get; set; }
		public string Text { get; set; }
		public bool IsTextHtml { get; set; }
		public string NavigateUrl { get; set; }
		public bool Selectable { get; set; }
		public bool Expanded { get; set; }
		public TreeViewNodeExpandMode ExpandMode { get; set; }
		public TreeViewNode ParentItem { get; internal set; }
		public TreeViewNodeCollection Items { get { return m_Items; } }
	}

	/// <summary>The child nodes of a node or of the tree.</summary>
	public class TreeViewNodeCollection : List<TreeViewNode>
	{
		private readonly TreeViewNode m_Owner;

		internal TreeViewNodeCollection(TreeViewNode owner)
		{
			m_Owner = owner;
		}

		public new void Add(TreeViewNode node)
		{
			node.ParentItem = m_Owner;
			base.Add(node);
		}
	}

	public class TreeViewNodeEventArgs : EventArgs
	{
		public TreeViewNodeEventArgs(TreeViewNode node)
		{
			Node = node;
		}

		public TreeViewNode Node { get; private set; }
	}

	/// <summary>The tree control.</summary>
	public class TreeView : WebControl
	{
		private readonly TreeViewNodeCollection m_Items = new TreeViewNodeCollection(null);

		public TreeView() : base(HtmlTextWriterTag.Div)
		{
		}

		public TreeViewNodeCollection Items { get { return m_Items; } }
		public TreeViewNode SelectedNode { get; set; }
		public bool ExpandOnRowClick { get; set; }
		public string LoadingMessage { get; set; }

		public event EventHandler<TreeViewNodeEventArgs> NodeExpanded;

		/// <summary>The node with this id anywhere in the tree (ids compare without case), or null.</summary>
		public TreeViewNode FindNode(string id)
		{
			return Find(m_Items, id);
		}

		private static TreeViewNode Find(IEnumerable<TreeViewNode> nodes, string id)
		{
			foreach (TreeViewNode node in nodes)
			{
				if (string.Compare(node.ID, id, StringComparison.OrdinalIgnoreCase) == 0)
					return node;
				TreeViewNode found = Find(node.Items, id);
				if (found != null)
					return found;
			}
			return null;
		}

		/// <summary>Expands a node on the server and raises NodeExpanded.</summary>
		public void ExpandNode(TreeViewNode node)
		{
			node.Expanded = true;
			if (NodeExpanded != null)
				NodeExpanded(this, new TreeViewNodeEventArgs(node));
		}

		protected override void RenderContents(HtmlTextWriter writer)
		{
			Render(writer, m_Items);
		}

		private void Render(HtmlTextWriter writer, IEnumerable<TreeViewNode> nodes)
		{
			writer.RenderBeginTag(HtmlTextWriterTag.Ul);
			foreach (TreeViewNode node in nodes)
			{
				writer.AddAttribute(HtmlTextWriterAttribute.Id, node.ID ?? string.Empty);
				writer.RenderBeginTag(HtmlTextWriterTag.Li);
				if (node.IsTextHtml)
					writer.Write(node.Text);
				else
					writer.WriteEncodedText(node.Text ?? string.Empty);
				if (node.Items.Count > 0)
					Render(writer, node.Items);
				writer.RenderEndTag();
			}
			writer.RenderEndTag();
		}
	}
}

namespace Syncfusion.Web.UI.WebControls.Shared
{
	/// <summary>The argument of a client callback.</summary>
	public class CallbackEventArgs : EventArgs
	{
		public CallbackEventArgs(string argument)
		{
			CallbackArgument = argument;
		}

		public string CallbackArgument { get; private set; }
	}
}

namespace Syncfusion.Web.UI.WebControls
{
	internal class NamespaceAnchor { }
}
