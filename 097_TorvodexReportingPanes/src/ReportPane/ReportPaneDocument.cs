using System;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.Panes.ReportPane
{
	/// <summary>What the report pane asks its host to do.</summary>
	public enum ReportPaneCommands
	{
		OpenReport,
		Import
	}

	public class ReportPaneCommandEventArgs : EventArgs
	{
		public ReportPaneCommandEventArgs(ReportPaneCommands command, object data)
		{
			Command = command;
			Data = data;
		}

		public ReportPaneCommands Command { get; private set; }
		public object Data { get; private set; }
	}

	/// <summary>Kind of the selected node of the report pane.</summary>
	public enum ReportPaneObjectType
	{
		None = 0,
		ReportCatalog = 1,
		Folder = 2,
		Report = 3,
		Catalog = ReportCatalog,
		BookFolder = 4,
		Book = 5,
		ScheduledTasks = 6,
		MineScheduledTasks = 7,
		AllScheduledTasks = 8,
		ScheduledTask = 9
	}

	/// <summary>The report tree of the pane: the catalog of the connection, its folders and their reports.</summary>
	internal sealed class ReportPaneDocument : PaneDocument<ReportPaneCommands>
	{
		public ReportPaneDocument(ReportPane pane)
			: base(pane)
		{
		}

		/// <summary>The connection logged in; null before the first login.</summary>
		public IApplicationConnection ApplicationConnection { get; set; }
	}

	public sealed class ReportPaneView : PaneView<ReportPaneCommands>
	{
		internal ReportPaneView(ReportPane pane)
			: base(pane.Document)
		{
		}
	}
}
