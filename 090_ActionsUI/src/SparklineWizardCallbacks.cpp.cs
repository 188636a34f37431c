/*
 * For one engine id, fetches the adapt-print and spreadsheet callbacks from the session's bridge
 * callbacks and keeps both native pointers for the sparkline wizard callbacks.
 */
using Torvodex.onVision.SpreadsheetDialogs.Sparklines.Wizard;

/************************ SparklineWizardCallbacks implementation ************************/
internal unsafe partial class SparklineWizardCallbacks : ISparklineWizardCallbacks
{
	private ISpreadsheetCallback* m_pSpreadsheetCallback;
	private IAdaptPrintCallback* m_pAdaptPrintCallback;

	public SparklineWizardCallbacks(COVSession* pSession, uint idEngine)
	{
		m_pAdaptPrintCallback = pSession->m_pIDBridgeCallbacks->GetAdaptPrintCallback(idEngine);
		m_pSpreadsheetCallback = pSession->m_pIDBridgeCallbacks->GetSpreadsheetCallback(idEngine);
	}
}
