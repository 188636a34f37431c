namespace Agora.ReportDesk.Documents.Excel
{
	/// <summary>
	/// What a static publish puts into the HTML pages of a sheet; set by the publish dialog and kept
	/// in the publishing options' buffer.
	/// </summary>
	public class OutputHTMLSheetOptions
	{
		public bool AllowCellComments { get; set; }
		public bool AllowGrouping { get; set; }
		public bool AllowImages { get; set; }
		public bool AllowTextBoxes { get; set; }
		public bool AllowCharts { get; set; }
		public bool DebugMode { get; set; }
		public bool UsePrintAreas { get; set; }
	}
}
