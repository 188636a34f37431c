using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Torvodex.onVision.WebServices.Commands;
using Torvodex.onVision.WSDataProvider.Reports;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// The session's report tree, loaded on demand ("load on demand") from the engine with SerializeReportTree:
	/// the root first, then the folders the user opens. Loaded nodes stay until Clear.
	/// </summary>
	public class LodReportTree
	{
		/// <summary>How many levels a folder loads at once when not only its children are asked for.</summary>
		public const int MaxDepth = 3;

		private readonly Dictionary<string, Node> m_Nodes = new Dictionary<string, Node>(StringComparer.OrdinalIgnoreCase);

		/// <summary>A node of the report tree.</summary>
		[DataContract(Name = "LodReportTree.Node", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Application.Classes")]
		public class Node
		{
			public enum NodeType
			{
				Repository,
				Folder,
				Report,
				Link,
				Snapshot
			}

			public Node()
			{
				Children = new List<Node>();
			}

			[DataMember]
			public string ID { get; set; }

			[DataMember]
			public string Text { get; set; }

			[DataMember]
			public NodeType Type { get; set; }

			[DataMember]
			public List<Node> Children { get; set; }

			public Node Parent { get; internal set; }
		}

		/// <summary>The root (repository) node; null until loaded.</summary>
		public Node Root { get; private set; }

		/// <summary>Loads the root and the first level below it.</summary>
		public void Load()
		{
			Clear();
			ReportTree tree;
			var command = new SerializeReportTree(string.Empty, 1, 1);
			if (command.Execute(out tree) != CommandStatus.Success || tree == null || tree.Root == null)
				throw new TORVODEXException(command.ErrorDescription);
			Root = Add(tree.Root, null, Node.NodeType.Repository);
			if (string.IsNullOrEmpty(Root.Text))
				Root.Text = tree.Name;
		}

		/// <summary>The node with this id: the root for an empty id, else a loaded node or the engine's folder.</summary>
		public Node Load(string guid)
		{
			if (Root == null)
				Load();
			if (string.IsNullOrEmpty(guid))
				return Root;
			Node node;
			if (m_Nodes.TryGetValue(guid, out node))
				return node;
			Folder folder;
			var command = new SerializeReportTree(guid, 1, 1);
			if (command.Execute(out folder) != CommandStatus.Success || folder == null)
				throw new TORVODEXException(command.ErrorDescription);
			return Add(folder, null, Node.NodeType.Folder);
		}

		/// <summary>Loads the children of a folder: one level, or MaxDepth levels.</summary>
		public void Load(Node node, bool singleLevel)
		{
			Folder folder;
			var command = new SerializeReportTree(node.ID ?? string.Empty, 1, singleLevel ? 1 : MaxDepth);
			if (command.Execute(out folder) != CommandStatus.Success || folder == null)
				throw new TORVODEXException(command.ErrorDescription);
			node.Children.Clear();
			AddChildren(node, folder);
		}

		public void Clear()
		{
			m_Nodes.Clear();
			Root = null;
		}

		private Node Add(Folder folder, Node parent, Node.NodeType type)
		{
			var node = new Node { ID = folder.ID, Text = folder.Name, Type = type, Parent = parent };
			if (!string.IsNullOrEmpty(node.ID))
				m_Nodes[node.ID] = node;
			AddChildren(node, folder);
			return node;
		}

		private void AddChildren(Node node, Folder folder)
		{
			foreach (Folder child in folder.Folders)
				node.Children.Add(Add(child, node, Node.NodeType.Folder));
			foreach (ReportItem report in folder.Reports)
			{
				var reportNode = new Node { ID = report.ID, Text = report.Name, Type = ToNodeType(report.Type), Parent = node };
				if (!string.IsNullOrEmpty(reportNode.ID))
					m_Nodes[reportNode.ID] = reportNode;
				node.Children.Add(reportNode);
			}
		}

		private static Node.NodeType ToNodeType(ReportType type)
		{
			switch (type)
			{
				case ReportType.Link: return Node.NodeType.Link;
				case ReportType.Snapshot: return Node.NodeType.Snapshot;
				default: return Node.NodeType.Report;
			}
		}
	}
}
