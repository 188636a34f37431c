// Members of the tree nodes and documents that the reporting dialogs (094's Open/Save-As dialog)
// call: a child with an icon set, the selectable and has-children state, the nodes of a level
// range, a node found by its text and the selection brought into view.
using System.Collections.Generic;
using System.Linq;

namespace Torvodex.ListControls
{
	public static class TreeNodeNavigation
	{
		extension(INode node)
		{
			/// <summary>Removes the node's children.</summary>
			public void RemoveChilds(bool notify)
			{
				((ITreeNode)node).RemoveChilds(notify);
			}
		}

		extension(ITreeNode node)
		{
			/// <summary>
			/// Adds a child showing the first icon of the set (the second, where there is one, when
			/// opened) at the given level under this node.
			/// </summary>
			public ITreeNode AddChild(string text, int[] icons, bool hasCheckBox, bool isParent, int level)
			{
				int icon = icons != null && icons.Length > 0 ? icons[0] : -1;
				ITreeNode child = node.AddChild(text, isParent, icon, null);
				child.OpenedIcon = icons != null && icons.Length > 1 ? icons[1] : icon;
				child.HasCheckBox = hasCheckBox;
				return child;
			}

			public bool IsSelectable
			{
				get { return ((Node)node).IsSelectable; }
				set { ((Node)node).IsSelectable = value; }
			}

			public bool HasChildren
			{
				get { return node.ChildCount > 0; }
			}

			/// <summary>Adds a child made from the item, one level below this node.</summary>
			public ITreeNode AddChild(TreeItem item)
			{
				return node.AddChild(item, node.Level + 1);
			}
		}

		private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<ITreeNodeExt2, Dictionary<int, string>> errors =
			new System.Runtime.CompilerServices.ConditionalWeakTable<ITreeNodeExt2, Dictionary<int, string>>();

		extension(ITreeNodeExt2 node)
		{
			/// <summary>Marks a column of the node as in error, with the message its tooltip shows.</summary>
			public void AddError(int columnID, string message)
			{
				errors.GetOrCreateValue(node)[columnID] = message ?? string.Empty;
				node.ToolTip = message;
			}

			public bool HasErrors
			{
				get
				{
					Dictionary<int, string> nodeErrors;
					return errors.TryGetValue(node, out nodeErrors) && nodeErrors.Count > 0;
				}
			}
		}

		extension(ListDocBase document)
		{
			/// <summary>The nodes whose level lies between from and to, in tree order.</summary>
			public IEnumerable<ITreeNode> GetNodes(int fromLevel, int toLevel)
			{
				return document.RootNode.GetChilds(true).Cast<ITreeNode>().Where(n => n.Level >= fromLevel && n.Level <= toLevel).ToList();
			}

			/// <summary>The first node with that text.</summary>
			public ITreeNode GetNode(string text)
			{
				return document.GetNode(n => n.Text == text);
			}

			public ITreeNode GetFirstVisibleNode()
			{
				return document.GetFirstVisibleNode(false);
			}

			/// <summary>Opens the parents of the selected nodes so that they can be seen.</summary>
			public void EnsureSelectionVisible()
			{
				foreach (ITreeNode selected in document.GetSelection())
				{
					document.EnsureNodeVisible(selected.ID);
				}
			}
		}
	}
}
