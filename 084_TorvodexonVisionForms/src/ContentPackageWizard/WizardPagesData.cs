/*
 * Holds the values gathered across the content package wizard pages. CollectAllTypesReports copies
 * the items selected in the report, style and template node collections into a ContentPackage.
 * Each enumerated node is passed to GetReports, which adds the node's folder if it has one and
 * otherwise adds its report, style or template according to its item type.
 */
using System;
using System.Collections.Generic;
using Torvodex.ListControls;

namespace Torvodex.onVision.Forms.ContentPackageWizard
{
	internal class WizardPagesData
	{
		public string Name { get; set; }
		public string UniqueName { get; set; }
		public string Version { get; set; }
        public string DependVersion { get; set; }
		public string Description { get; set; }
		public string OutputPath { get; set; }
        public string LocalVariables { get; set; }
        public Torvodex.ListControls.INodeCollection NodeReportsCollection { get; set; }
        public Torvodex.ListControls.INodeCollection NodeStylesCollection { get; set; }
        public Torvodex.ListControls.INodeCollection NodeTemplatesCollection { get; set; }
        public List<Common.ObjectModel.ISharedMedium> SharedMedia { get; set; }
        public List<Olap.ObjectModel.IDatabaseAlias> DatabaseAliases { get; set; }
        public List<Common.ObjectModel.IVariable> GlobalVariables { get; set; }
		public bool AllDataCompleted { get; set; }

		/// <summary>
		/// Only some members get defaults here, and NodeTemplatesCollection, the version strings
		/// and the lists stay null. All three node collections must therefore be assigned before
		/// CollectAllTypesReports runs.
		/// </summary>
		public WizardPagesData()
		{
			Name = string.Empty;
			Description = string.Empty;
			OutputPath = string.Empty;
			this.NodeReportsCollection = null;
			this.NodeStylesCollection = null;
			this.SharedMedia = null;
			this.GlobalVariables = null;
		}

		/// <summary>
		/// Visits the nodes enumerated directly from each collection, in the order reports, styles,
		/// templates. GetReports does not descend into child nodes.
		/// </summary>
		public void CollectAllTypesReports(Reporting.ContentPackage contentPackage)
		{
			foreach (ITreeNode node in this.NodeReportsCollection)
			{
				this.GetReports(node, contentPackage);
			}


			foreach (ITreeNode node in this.NodeStylesCollection)
			{
				this.GetReports(node, contentPackage);
			}


			foreach (ITreeNode node in this.NodeTemplatesCollection)
			{
				this.GetReports(node, contentPackage);
			}

		}
		private void GetReports(Torvodex.ListControls.ITreeNode node, Torvodex.onVision.Forms.Reporting.ContentPackage contentPackage)
		{
			if (null == node)
			{
				return;
			}
			if (null == contentPackage)
			{
				return;
			}
			// Null nodes, a null package, and nodes whose user data is not NodeData are skipped
			// without error.
			Torvodex.Reporting.Controls.ReportBrowserDocumentBase.NodeData nodeData = node.UserData as Torvodex.Reporting.Controls.ReportBrowserDocumentBase.NodeData;
			if (null != nodeData)
			{
                if (null == nodeData.Folder)
                {
                    // Item types other than report, style and template add nothing. A style or
                    // template whose Report lacks the expected interface is passed on as null.
                    switch (nodeData.ItemType)
                    {
                        case Torvodex.Reporting.Controls.ReportingStructureMode.RsmReport:
                            contentPackage.AddReport(nodeData.Report);
                            break;

                        case Torvodex.Reporting.Controls.ReportingStructureMode.RsmStyle:
                            contentPackage.AddStyle(nodeData.Report as Torvodex.Reporting.ObjectModel.onVision.IReportStyle);
                            break;

                        case Torvodex.Reporting.Controls.ReportingStructureMode.RsmTemplate:
                            contentPackage.AddTemplate(nodeData.Report as Torvodex.Reporting.ObjectModel.onVision.IReportTemplate);
                            break;
                    }

                }
                else
                {
                    contentPackage.AddFolder(nodeData.Folder);
                }
			}
		}
	}
}
