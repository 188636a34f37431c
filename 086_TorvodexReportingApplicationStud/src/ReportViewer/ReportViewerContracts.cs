// Contracts of the embeddable report viewer that ReportViewer implements and its host uses.
using System;
using System.Drawing.Printing;

namespace Torvodex.Reporting.ApplicationStudio
{
	/// <summary>The Application Studio session a viewer is attached to.</summary>
	public interface IApplicationStudio
	{
		bool Connected { get; }
		event EventHandler<EventArgs> LoggedIn;
		event EventHandler<EventArgs> LoggedOut;
	}
}

namespace Torvodex.Reporting.ApplicationStudio.ReportViewer
{
	/// <summary>Result code of the sheet's print call (the control's codes).</summary>
	public enum PrintResult
	{
		Success = 0,
		Canceled = 1,
		Failed = -1
	}

	/// <summary>Export formats; all but Xml are the control's export codes.</summary>
	public enum ExportFormat
	{
		Xml = 0,
		Excel = 1,
		ExcelXml = 2
	}

	public delegate void ReportActionDelegate(object sender, ReportActionEventArgs e);

	public delegate void JumpDelegate(object sender, JumpEventArgs e);

	/// <summary>What a host application uses of the report viewer.</summary>
	public interface IReportViewer
	{
		IApplicationStudio ApplicationStudio { get; set; }
		bool ViewerVisible { get; set; }
		bool ShowReport(Guid report);
		bool ShowReport(string report);
		bool CalculateReport();
		PrintResult PrintReport(PrinterSettings options);
		PrintResult PrintReport(PrinterSettings options, bool overridePageSettings);
		bool ExportReportToXml(ref string xml);
		bool ExportReport(ExportFormat format, out string outputData);
		bool ShowPageSetupDialog();
		bool ShowPrintDialog(bool print);
		bool ShowPrintPreview();
		void ClosePrintPreview();
		event ReportActionDelegate ReportLoaded;
		event ReportActionDelegate ReportCalculated;
		event JumpDelegate JumpExecuted;
	}
}
