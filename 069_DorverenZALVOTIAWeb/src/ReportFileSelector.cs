namespace Dorveren.ZALVOTIA.Web {

	/// <summary>
	/// The page that picks the report file; the other pages take its help label text.
	/// </summary>
	public class ReportFileSelector : PageBase {
	}
}
