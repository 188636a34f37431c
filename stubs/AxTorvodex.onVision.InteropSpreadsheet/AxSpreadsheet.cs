// Stand-in for AxTorvodex.onVision.InteropSpreadsheet.AxSpreadsheet, the ActiveX wrapper of the onVision
// spreadsheet control (a native COM control with its calculation engine, not rebuilt here). It is a
// plain WinForms control that holds the state the program sets and reads: no report is ever loaded
// (LoadReportFromRepository answers false, the report names stay empty), printing and export report
// failure, and no engine events are raised.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvodex.onVision.InteropSpreadsheet;

namespace AxTorvodex.onVision.InteropSpreadsheet
{
	/// <summary>Event data of ChangeReport: the report asked for, and whether the change is allowed.</summary>
	public class IAdaptEvents_ChangeReportEvent
	{
		public string strReport;
		public bool allow;

		public IAdaptEvents_ChangeReportEvent(string strReport, bool allow)
		{
			this.strReport = strReport;
			this.allow = allow;
		}
	}

	public delegate void IAdaptEvents_ChangeReportEventHandler(object sender, IAdaptEvents_ChangeReportEvent e);

	public class AxSpreadsheet : Control, ISupportInitialize
	{
		private readonly OlapState _olap = new OlapState();
		private readonly SheetState _sheet = new SheetState();
		private readonly PrintState _print = new PrintState();

		public event IAdaptEvents_ChangeReportEventHandler ChangeReport;

		public string ReportName { get; private set; }
		public string ReportGUID { get; private set; }
		public string ReportUniqueName { get; private set; }
		public string ReportTemplate { get; set; }
		public int UseReportTemplate { get; set; }
		public bool AutoCalculate { get; set; }
		public bool CtlUpdate { get; set; } = true;
		public IPrintSetup PrintSetup { get { return _print; } }
		public Worksheet ActiveWorksheet { get { return _sheet; } }
		public int MainWnd { get; private set; }
		public int Session { get; private set; }

		public void BeginInit() { }
		public void EndInit() { }

		public AdaptOlap GetOlap() { return _olap; }
		public object GetOcx() { return this; }
		public void SetMainWnd(int hwnd) { MainWnd = hwnd; }
		public void SetSession(int session, int engine) { Session = session; }
		public void ClosePrintPreview(int reserved) { }
		/// <summary>The preview needs the engine's page layout; the stand-in opens none.</summary>
		public bool PrintPreview() { return false; }
		public void RemoveToolBarButtonGroups(bool file, bool print, bool view, bool close) { }
		public void HandleCommand(int command) { }

		public void DestroyReport()
		{
			ReportName = ReportGUID = ReportUniqueName = null;
			_olap.SetModified(false);
		}

		/// <summary>Export needs the engine; the stand-in has none.</summary>
		public bool ExportReport(int format, out string result)
		{
			result = null;
			return false;
		}

		/// <summary>Raises ChangeReport; the answer says whether a handler allowed the change.</summary>
		protected bool OnChangeReport(string report)
		{
			IAdaptEvents_ChangeReportEvent e = new IAdaptEvents_ChangeReportEvent(report, true);
			if (ChangeReport != null) ChangeReport(this, e);
			return e.allow;
		}

		private sealed class OlapState : AdaptOlap
		{
			private bool _autoExecute;
			private bool _viewMode = true;
			private bool _modified;

			public bool CalcManually { get; set; }
			public bool GetAutoExecuteReport() { return _autoExecute; }
			public void SetAutoExecuteReport(bool value) { _autoExecute = value; }
			public bool IsInViewMode() { return _viewMode; }

			public int ChangeMode()
			{
				_viewMode = !_viewMode;
				return 0;
			}

			public bool IsModified() { return _modified; }
			public void SetModified(bool modified) { _modified = modified; }
			public bool LoadReportFromRepository(int listManager, string reportID, string uniqueName) { return false; }

			public bool SaveReport(int asLibraryReport, ref bool canceled)
			{
				canceled = false;
				return false;
			}

			public void SetOlapParams(bool calculateActionConditions, bool calculated, bool observationsOnly, bool immediateWriteback, int writebackBehavior) { }
		}

		private sealed class SheetState : Worksheet, IPageSetup
		{
			public IPageSetup PageSetup { get { return this; } }
			public int Print() { return -1; }
			public int PrintPreview() { return -1; }

			/// <summary>The report XML is written by the engine; the stand-in has none.</summary>
			public object GetReportXml() { throw new InvalidOperationException("No report engine: the sheet holds no calculated report."); }
			public bool ShowPageDialog() { return false; }

			public void SetScale(short nMode, int nScaleFactor)
			{
				ScaleMode = nMode;
				ScaleFactor = nScaleFactor;
			}

			public short Orientation { get; set; } = 1;
			public short PaperSize { get; set; }
			public int DefaultSource { get; set; }
			public float LeftMargin { get; set; }
			public float RightMargin { get; set; }
			public float TopMargin { get; set; }
			public float BottomMargin { get; set; }
			public float HeaderMargin { get; set; }
			public float FooterMargin { get; set; }
			public bool CenterHorizontally { get; set; }
			public bool CenterVertically { get; set; }
			public string Header { get; set; }
			public string Footer { get; set; }
			public bool PrintHeaderLine { get; set; }
			public bool PrintFooterLine { get; set; }
			public bool PrintGridLines { get; set; }
			public string PrintRange { get; set; }
			public string PrintTitleRows { get; set; }
			public string PrintTitleColumns { get; set; }
			public bool PrintRowTitle { get; set; }
			public bool PrintColumnTitle { get; set; }
			public bool PrintRowTitleFirstPageOnly { get; set; }
			public bool PrintColumnTitleFirstPageOnly { get; set; }
			public short ScaleMode { get; private set; }
			public int ScaleFactor { get; private set; }
		}

		private sealed class PrintState : IPrintSetup
		{
			public void RestoreDefaults()
			{
				Printer = PrintFileName = null;
				PrintToFile = SortPages = OnlyEven = OnlyUneven = false;
				PageFrom = PageTo = 0;
				Copies = 1;
			}

			public bool ShowPrintDialog() { return false; }
			public string Printer { get; set; }
			public bool PrintToFile { get; set; }
			public string PrintFileName { get; set; }
			public int PageFrom { get; set; }
			public int PageTo { get; set; }
			public int Copies { get; set; } = 1;
			public bool SortPages { get; set; }
			public bool OnlyEven { get; set; }
			public bool OnlyUneven { get; set; }
		}
	}
}
