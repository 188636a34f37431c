namespace Agora.ReportDesk.Documents.Excel.Debug
{
	/// <summary>
	/// The Excel handler's debug switches, one set for the program; the publish dialog hands the
	/// publishing debug mode on to the publishing options.
	/// </summary>
	public class ExcelDebugModes
	{
		private static readonly ExcelDebugModes _instance = new ExcelDebugModes();

		public static ExcelDebugModes Instance
		{
			get { return _instance; }
		}

		public bool ExcelPublishingDebugMode { get; set; }
	}
}
