using System.Collections.Generic;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.CosObjectModel;

namespace Torvodex.onVision.WebServices.Handlers.ReportTree
{
	/// <summary>
	/// Reads the session's report tree for the metadata API: the root's nodes, or one node, as SimpleReports.
	/// </summary>
	internal class ReportTreeHandler
	{
		private readonly LodReportTree m_Tree;

		public ReportTreeHandler(LodReportTree tree)
		{
			m_Tree = tree;
		}

		/// <summary>The root node, without its children.</summary>
		public SimpleReport LoadRootNode()
		{
			LodReportTree.Node root = m_Tree.Load(string.Empty);
			return new SimpleReport { Id = root.ID, Name = root.Text, Type = root.Type.ToString() };
		}

		/// <summary>The nodes below the root: the first level, or (recursive) the whole tree.</summary>
		public List<SimpleReport> LoadRoot(bool recursive)
		{
			LodReportTree.Node root = m_Tree.Load(string.Empty);
			if (recursive)
				LoadAll(root);
			return Convert(root).Children;
		}

		/// <summary>One node with the nodes below it (its folder loaded if not yet).</summary>
		public SimpleReport Load(string reportId)
		{
			LodReportTree.Node node = m_Tree.Load(reportId);
			if (node.Children.Count == 0 && (node.Type == LodReportTree.Node.NodeType.Folder || node.Type == LodReportTree.Node.NodeType.Repository))
				m_Tree.Load(node, true);
			return Convert(node);
		}

		private void LoadAll(LodReportTree.Node node)
		{
			foreach (LodReportTree.Node child in node.Children)
			{
				if (child.Type != LodReportTree.Node.NodeType.Folder)
					continue;
				if (child.Children.Count == 0)
					m_Tree.Load(child, false);
				LoadAll(child);
			}
		}

		private static SimpleReport Convert(LodReportTree.Node node)
		{
			var report = new SimpleReport { Id = node.ID, Name = node.Text, Type = node.Type.ToString() };
			foreach (LodReportTree.Node child in node.Children)
				report.Children.Add(Convert(child));
			return report;
		}
	}

	/// <summary>Writes report-tree nodes.</summary>
	internal class ReportTreeResponseWriter : ResponseWriterBase
	{
		public const string METADATARESPONSE_PARAM_NAME = "MetaDataResponse.ReportTree";
		private readonly List<SimpleReport> m_Reports;

		public ReportTreeResponseWriter(List<SimpleReport> reports)
		{
			m_Reports = reports;
		}

		public override string ResponseParameterName
		{
			get { return METADATARESPONSE_PARAM_NAME; }
		}

		public override void Write()
		{
			WriteResultsToResponse(m_Reports);
		}
	}
}
