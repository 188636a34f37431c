/*
 * Builds the report pane's tree out of pane objects: the catalog is the root, each folder adds its
 * sub folders and reports the first time its branch opens, and reports are leaves. The root starts
 * with no catalog. Expand takes the connection's catalog, rebuilds the children through Refresh
 * and opens the node, and Colapse drops the catalog and closes the node. A double click on a
 * report hands the owning pane an OpenReport command carrying that report.
 */
using System;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.Panes.ReportPane.Nodes
{
	/// <summary>The root node: the report catalog of the logged-in connection.</summary>
	internal sealed class ReportCatalog : PaneObjectBase
	{
		/// <summary>
		/// Null until Expand runs and again after Colapse; while it is null, Name is empty and the
		/// root gets no children.
		/// </summary>
		private IConnectionReportCatalog catalog;

		public ReportCatalog(PaneDocument document)
			: base(document)
		{
		}

		public override object Object
		{
			get { return this.catalog; }
		}

		public override string Name
		{
			get { return this.catalog == null ? string.Empty : this.catalog.Name; }
		}

		public override int ObjectType
		{
			get { return (int)ReportPaneObjectType.ReportCatalog; }
		}

		public override int CompareTo(PaneObjectBase paneObjectBase)
		{
			// Orders by name, ignoring case under the current culture, so "finance" and "Finance"
			// compare equal.
			return string.Compare(this.Name, paneObjectBase.Name, StringComparison.CurrentCultureIgnoreCase);
		}

		/// <summary>Shows the catalog of the connection with its folders opened.</summary>
		public void Expand(IApplicationConnection connection)
		{
			this.catalog = connection.ReportCatalog;
			// Refresh removes the old folder nodes and, if the node was already open, fills it
			// from the new catalog; OpenNode then fills it if it is still unfilled and marks it
			// opened.
			this.Refresh();
			this.OpenNode();
		}

		/// <summary>Drops the folder nodes and the catalog.</summary>
		public void Colapse()
		{
			this.catalog = null;
			// With no catalog, Refresh leaves no children, but OnBranchOpening still returns true,
			// so an open node would stay open without the next line.
			this.Refresh();
			this.m_treeNode.Opened = false;
		}

		protected override bool OnBranchOpening()
		{
			if (this.catalog != null)
				foreach (IFolder folder in this.catalog.Folders)
					this.AddChild(new Folder(this, folder));
			// Returning true even without a catalog marks the branch filled, so it is not filled
			// again until Refresh resets it.
			return true;
		}
	}

	internal sealed class Folder : PaneObjectBase
	{
		private readonly IFolder folder;

		public Folder(PaneObjectBase parent, IFolder folder)
			: base(parent)
		{
			this.folder = folder;
		}

		public override object Object
		{
			get { return this.folder; }
		}

		public override string Name
		{
			get { return this.folder.Name; }
		}

		public override int ObjectType
		{
			get { return (int)ReportPaneObjectType.Folder; }
		}

		public override int CompareTo(PaneObjectBase paneObjectBase)
		{
			return string.Compare(this.Name, paneObjectBase.Name, StringComparison.CurrentCultureIgnoreCase);
		}

		/// <summary>Detaches the folder node, and with deep its child nodes, from their objects.</summary>
		public void UnsubscribeEvents(bool deep)
		{
			this.UnsubscribeEvents();
			if (deep && this.m_treeNode != null)
				this.RemoveChildren();
		}

		protected override bool OnBranchOpening()
		{
			// Null collections are skipped, and sub folders are added before reports.
			if (this.folder.Folders != null)
				foreach (IFolder child in this.folder.Folders)
					this.AddChild(new Folder(this, child));
			if (this.folder.Reports != null)
				foreach (IReport report in this.folder.Reports)
					this.AddChild(new ReportBase(this, report));
			return true;
		}
	}

	/// <summary>A report of a folder; a double click asks the host to open it.</summary>
	internal sealed class ReportBase : PaneObjectBase
	{
		private readonly IReport report;

		public ReportBase(PaneObjectBase parent, IReport report)
			: base(parent)
		{
			this.report = report;
		}

		public override object Object
		{
			get { return this.report; }
		}

		public override string Name
		{
			get { return this.report.Name; }
		}

		public override int ObjectType
		{
			get { return (int)ReportPaneObjectType.Report; }
		}

		protected override bool HasChildren
		{
			get { return false; }
		}

		public override int CompareTo(PaneObjectBase paneObjectBase)
		{
			return string.Compare(this.Name, paneObjectBase.Name, StringComparison.CurrentCultureIgnoreCase);
		}

		public new void UnsubscribeEvents()
		{
			base.UnsubscribeEvents();
		}

		protected override ListViewCommands OnNodeDoubleClick()
		{
			((ReportPane)this.Document.ParentPane).FireEvent(this, new ReportPaneCommandEventArgs(ReportPaneCommands.OpenReport, this.report));
			return ListViewCommands.Processed;
		}
	}
}
