using Syncfusion.Web.UI.WebControls.Tools;

namespace Torvodex.onVision.WebServices.Application.Classes
{
	/// <summary>
	/// Fills the report pane's tree view from the session's report tree (LodReportTree): the nodes loaded so
	/// far, and the children of a node when it is opened.
	/// </summary>
	public static class ReportTreeTool
	{
		/// <summary>Lets the page shape a tree-view node for its report-tree node (links, expand mode).</summary>
		public delegate void CustomizeNode(TreeViewNode node, LodReportTree.Node data);

		public static void ApplyDefaultLooks(TreeView treeView)
		{
			treeView.CssClass = "ReportTree";
		}

		/// <summary>
		/// Builds the tree from the root's loaded nodes; a start node not among them is loaded with its folder
		/// and added below the root.
		/// </summary>
		public static void Load(TreeView treeView, string startNode, CustomizeNode customize)
		{
			LodReportTree tree = TORVODEXSessionVariables.Instance.LodReportTree;
			treeView.Items.Clear();
			LodReportTree.Node root = tree.Load(string.Empty);
			foreach (LodReportTree.Node child in root.Children)
				treeView.Items.Add(Create(child, customize));
			if (!string.IsNullOrEmpty(startNode) && treeView.FindNode(startNode) == null)
			{
				LodReportTree.Node node;
				try
				{
					node = tree.Load(startNode);
				}
				catch (TORVODEXException)
				{
					return;
				}
				if (node != root && node.Parent == null)
					treeView.Items.Add(Create(node, customize));
			}
		}

		/// <summary>Adds the children of an opened node, loading them from the engine when not loaded yet.</summary>
		public static void LoadChildren(TreeViewNode treeViewNode, CustomizeNode customize)
		{
			LodReportTree tree = TORVODEXSessionVariables.Instance.LodReportTree;
			LodReportTree.Node node = tree.Load(treeViewNode.ID);
			if (node.Children.Count == 0)
				tree.Load(node, true);
			treeViewNode.Items.Clear();
			foreach (LodReportTree.Node child in node.Children)
				treeViewNode.Items.Add(Create(child, customize));
		}

		/// <summary>Takes the node texts from the report tree again (after a change of the report language).</summary>
		public static void UpdateReportTreeLanguage(TreeView treeView)
		{
			LodReportTree tree = TORVODEXSessionVariables.Instance.LodReportTree;
			foreach (TreeViewNode node in treeView.Items)
				Update(tree, node);
		}

		private static void Update(LodReportTree tree, TreeViewNode treeViewNode)
		{
			if (!treeViewNode.IsTextHtml)
			{
				LodReportTree.Node node = tree.Load(treeViewNode.ID);
				treeViewNode.Text = node.Text;
			}
			foreach (TreeViewNode child in treeViewNode.Items)
				Update(tree, child);
		}

		private static TreeViewNode Create(LodReportTree.Node node, CustomizeNode customize)
		{
			var treeViewNode = new TreeViewNode { ID = node.ID, Text = node.Text };
			if (customize != null)
				customize(treeViewNode, node);
			foreach (LodReportTree.Node child in node.Children)
				treeViewNode.Items.Add(Create(child, customize));
			return treeViewNode;
		}
	}
}
