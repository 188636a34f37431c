namespace Agora.ReportDesk.Documents.Executive.Debug
{
	/// <summary>
	/// The Executive handler's debug switches, one set for the program, set from its debug panel
	/// (frmDebug): keep the temporary files of a publish, and log the publishing steps.
	/// </summary>
	public class ExecutiveDebugModes
	{
		private static readonly ExecutiveDebugModes _instance = new ExecutiveDebugModes();

		public static ExecutiveDebugModes Instance
		{
			get { return _instance; }
		}

		public bool LeaveTempData { get; set; }
		public bool LeaveTempPublishOptionsData { get; set; }
		public bool LogPublishing { get; set; }
	}
}
