/*
 * Embeds the onVision spreadsheet ActiveX in a WinForms control that shows, calculates, prints and
 * exports repository reports. Assigning an Application Studio subscribes the viewer to its login
 * events. On login the spreadsheet is registered as a report engine and its ID is kept; on logout
 * the engine is removed and the sheet is hidden, so reports can only be loaded between the two.
 * Reports load through the studio's COM application under that engine ID, and the sheet must then
 * be in view mode. Report jumps are resolved against the session's report catalog, offered to
 * JumpExecuted handlers and then loaded asynchronously.
 */
using System;

namespace Torvodex.Reporting.ApplicationStudio.ReportViewer
{
	/// <summary>
	/// Payload of ReportLoaded and ReportCalculated; the viewer passes the report's unique name as
	/// technicalName.
	/// </summary>
	public class ReportActionEventArgs
	{
		private Guid report;
		
		private string technicalName;

		public Guid Report
		{
			get { return this.report; }
		}

		public string TechnicalName
		{
			get { return this.technicalName; }
		}

		public ReportActionEventArgs(Guid report, string technicalName)
		{
			this.report = report;
			this.technicalName = technicalName;
		}
	}

	/// <summary>
	/// Setting Cancel in a JumpExecuted handler stops the viewer from loading the target and makes
	/// the spreadsheet refuse the report change.
	/// </summary>
	public class JumpEventArgs : System.ComponentModel.CancelEventArgs
	{
		private Guid report;

		private string reportTechName;

		public Guid TargetReport
		{
			get { return this.report; }
		}

		public string TargetReportTechnicalName
		{
			get { return this.reportTechName; }
		}

		public JumpEventArgs(Guid report, string reportTechName)
		{
			this.report = report;
			this.reportTechName = reportTechName;
		}
	}

	public class NotInitializedException : AlnoLix.Tools.DWCoreException
	{
		public NotInitializedException() : base("Report viewer does not have Application Studio instance assigned.")
		{ }
	}

	public class NotLoggedInException : AlnoLix.Tools.DWCoreException
	{
		public NotLoggedInException() : base("Parent Application Studio is not logged in to any repository.")
		{ }
	}

	public class NoReportException : AlnoLix.Tools.DWCoreException
	{
		public NoReportException() : base("No report is loaded in the viewer.")
		{ }
	}

	public class ReportCalcErrorException : AlnoLix.Tools.DWCoreException
	{
		public ReportCalcErrorException() : base("The current report cannot be calculated.")
		{ }
	}

    public sealed class ReportViewer : System.Windows.Forms.Control, IReportViewer
	{
		private ApplicationStudio studio;

		/// <summary>
		/// The spreadsheet ActiveX that renders reports; it fills the client area inside the border
		/// and is hidden while no report is ready to show.
		/// </summary>
		private AxTorvodex.onVision.InteropSpreadsheet.AxSpreadsheet adapt;

		private System.Windows.Forms.BorderStyle border;

		/// <summary>
		/// Holds the value AddReportEngine returned and is reset to 0 on removal; hasEngine, not
		/// this value, decides whether an engine is registered.
		/// </summary>
		private uint engineID;

		private bool hasEngine;

        public string ReportName
        {
			// Null unless an Application Studio is assigned and logged in.
			get { return (this.studio != null && this.studio.Connected) ? this.adapt.ReportName : null; }
        }

		internal bool HasEngine
		{
			get { return this.hasEngine; }
		}
			
		internal uint EngineID
		{
			get { return this.engineID; }
		}

		public ReportViewer()
		{
			this.adapt = new AxTorvodex.onVision.InteropSpreadsheet.AxSpreadsheet();
			this.Controls.Add(this.adapt);
			// The control is initialised before it is hidden and subscribed to, and it stays
			// hidden until a report is shown.
			this.adapt.BeginInit();
			this.adapt.EndInit();
			this.adapt.Visible = false;
			// ChangeReport carries the name of a report to switch to in e.strReport;
			// adapt_ChangeReport decides whether the switch is allowed.
			this.adapt.ChangeReport += new AxTorvodex.onVision.InteropSpreadsheet.IAdaptEvents_ChangeReportEventHandler(this.adapt_ChangeReport);
			this.border = System.Windows.Forms.BorderStyle.FixedSingle;
			// UserPaint lets OnPaint draw the background and border itself, and ResizeRedraw
			// repaints everything on resize so the border follows the new edges.
			this.SetStyle(System.Windows.Forms.ControlStyles.UserPaint | System.Windows.Forms.ControlStyles.ResizeRedraw, true);
			this.engineID = 0;
			this.hasEngine = false;
		}

		/// <summary>
		/// Dividing by 3.937 turns hundredths of an inch, the unit of PrinterSettings margins, into
		/// whole millimetres: a margin of 100 gives 25.4, which rounds to 25.
		/// </summary>
		private static int ConvertInchToMM(int size)
		{
			return (int)System.Math.Round((float)size / 3.937);
		}

		protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
		{
			// The background is filled only while the spreadsheet is hidden; when the spreadsheet
			// is visible it covers everything inside the border.
			if (this.adapt == null || !this.adapt.Visible)
				e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Control, this.ClientRectangle);
			if (this.border != System.Windows.Forms.BorderStyle.None)
			{
				System.Drawing.Pen pen = new System.Drawing.Pen(this.ForeColor, 1);
				System.Drawing.Rectangle rc = this.ClientRectangle;
				// Shrinking the rectangle by one pixel keeps the right and bottom lines inside the
				// client area; at full size DrawRectangle would put them one pixel outside.
				--rc.Width;
				--rc.Height;
				e.Graphics.DrawRectangle(pen, rc);
			}
		}

		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);
			if (this.adapt != null)
			{
				// With a border the spreadsheet is inset one pixel on each side so the border
				// stays visible; for example, a 200x100 client area gives bounds (1,1,198,98).
				if (this.border != System.Windows.Forms.BorderStyle.None)
					this.adapt.Bounds = new System.Drawing.Rectangle(1, 1, this.ClientRectangle.Width - 2, this.ClientRectangle.Height - 2);
				else
					this.adapt.Bounds = this.ClientRectangle;
			}
		}

		protected override void Dispose(bool disposing)
		{
			// A second Dispose call returns at once.
			if (this.IsDisposed)
				return;
			if (disposing)
			{
				if (this.studio != null)
				{
					this.studio.LoggedIn -= this.studio_LoggedIn;
					this.studio.LoggedOut -= this.studio_LoggedOut;
				}
				// The engine is removed before studio is cleared, because the COM application can
				// only be reached through studio.
				if (this.hasEngine)
				{
					this.studio.COMApplication.RemoveReportEngine(this.engineID);
					this.engineID = 0;
					this.hasEngine = false;
				}
				this.studio = null;
				this.Controls.Remove(this.adapt);
				this.adapt.ChangeReport -= new AxTorvodex.onVision.InteropSpreadsheet.IAdaptEvents_ChangeReportEventHandler(this.adapt_ChangeReport);
				// Forces a full collection and waits for finalizers before the ActiveX wrapper is
				// disposed and dropped.
				GC.Collect();
				GC.WaitForPendingFinalizers();
				this.adapt.Dispose();
				this.adapt = null;
			}
			base.Dispose(disposing);
		}

		#region Public properties

		[System.ComponentModel.Description("Style of the border of viewer control.")]
		[System.ComponentModel.DefaultValue(System.Windows.Forms.BorderStyle.FixedSingle)]
		[System.ComponentModel.Browsable(true)]
		public System.Windows.Forms.BorderStyle BorderStyle
		{
			get
			{
				return this.border;
			}
			set
			{
				this.border = value;
				if (this.adapt != null)
				{
					if (this.border != System.Windows.Forms.BorderStyle.None)
						this.adapt.Bounds = new System.Drawing.Rectangle(1, 1,
							this.ClientRectangle.Width - 2, this.ClientRectangle.Height - 2);
					else
						this.adapt.Bounds = this.ClientRectangle;
				}
				// Applies the same inset as OnSizeChanged, then repaints so the border appears or
				// disappears at once.
				this.Invalidate();
			}
		}

		[System.ComponentModel.Browsable(false)]
		public IApplicationStudio ApplicationStudio
		{
			get { return this.studio; }
			set
			{
				// A studio can be assigned only once and never cleared, so the viewer stays tied
				// to it until it is disposed.
				if (value == null)
					throw new InvalidOperationException("Application Studio instance assigned cannot be null.");
				if (this.studio != null)
					throw new InvalidOperationException("This instance is already assigned to another Application Studio.");
				this.studio = value as ApplicationStudio;
				studio.LoggedIn += new EventHandler<EventArgs>(studio_LoggedIn);
				studio.LoggedOut += new EventHandler<EventArgs>(studio_LoggedOut);
				// A studio that is already logged in raises no further LoggedIn event, so the
				// engine is registered here directly.
				if (studio.Connected)
					studio_LoggedIn(null, EventArgs.Empty);
			}
		}

		[System.ComponentModel.Browsable(false)]
		public bool ViewerVisible
		{
			get { return this.adapt.Visible; }
			set
			{
				this.adapt.Visible = value;
				this.Invalidate();
			}
		}

        [System.ComponentModel.Browsable(false)]
		public bool AutoCalculate
		{
			get
			{
				Torvodex.onVision.InteropSpreadsheet.IAdaptOlap olap = this.adapt.GetOlap();
				bool result = this.adapt.GetOlap().GetAutoExecuteReport();
				System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
				return result;
			}
			set
			{
				if (this.studio == null)
					throw new NotInitializedException();
				Torvodex.onVision.InteropSpreadsheet.IAdaptOlap olap = this.adapt.GetOlap();
				// Manual calculation and automatic execution are always set as opposites.
				olap.CalcManually = !value;
				olap.SetAutoExecuteReport(value);
				System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
				// A null or empty ReportGUID means no report is loaded, so ReportCalculated is
				// raised only when switching on while logged in with a report loaded.
				string report = this.adapt.ReportGUID;
				if (value && this.studio.Connected && report != null && report.Length > 0)
					this.OnReportCalculated(new System.Guid(report), this.adapt.ReportUniqueName);
			}
		}

		#endregion Public properties

		#region Public methods

		/// <summary>
		/// Guid.Empty clears the sheet, shows it empty and returns true. A failed load returns
		/// false and leaves the sheet hidden, and a report that does not reach view mode throws
		/// ReportCalcErrorException.
		/// </summary>
		public bool ShowReport(Guid report)
		{
			if (this.studio == null)
				throw new NotInitializedException();
			if (!hasEngine)
				throw new NotInitializedException();
			if (!this.studio.Connected)
				throw new NotLoggedInException();
			// Any open print preview is closed and the sheet is hidden while the report is being
			// replaced.
			this.adapt.ClosePrintPreview(0);
			this.adapt.Visible = false;
			if (report == Guid.Empty)
				this.adapt.DestroyReport();
			else
			{
				// The load goes through the COM application under this viewer's engine ID, not
				// through the spreadsheet itself.
				if (!this.studio.COMApplication.LoadReportByID(this.engineID, report.ToString()))
					return false;
				if (!this.adapt.GetOlap().IsInViewMode())
					throw new ReportCalcErrorException();
				this.OnReportLoaded(report, this.adapt.ReportUniqueName);
			}
			this.adapt.Visible = true;
			return true;
		}

		/// <summary>
		/// Follows the same flow as ShowReport(Guid) but is keyed by unique name; null or empty
		/// clears the sheet, and the GUID for ReportLoaded is read back from the loaded report.
		/// </summary>
		public bool ShowReport(string report)
		{
			if (!hasEngine)
				throw new NotInitializedException();
			if (this.studio == null)
				throw new NotInitializedException();
			if (!this.studio.Connected)
				throw new NotLoggedInException();
			this.adapt.ClosePrintPreview(0);
			this.adapt.Visible = false;
			if (string.IsNullOrEmpty(report))
				this.adapt.DestroyReport();
			else
			{
				if (!this.studio.COMApplication.LoadReportByUniqueName(this.engineID, report))
					return false;
				Torvodex.onVision.InteropSpreadsheet.AdaptOlap olap = this.adapt.GetOlap();
				if (!olap.IsInViewMode())
					throw new ReportCalcErrorException();
				System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
				this.OnReportLoaded(new Guid(this.adapt.ReportGUID), this.adapt.ReportUniqueName);
			}
			this.adapt.Visible = true;
			return true;
		}

		/// <summary>
		/// If the sheet starts in view mode, it is hidden and ChangeMode runs twice; otherwise
		/// ChangeMode runs once. Any nonzero result throws ReportCalcErrorException, and success
		/// shows the sheet and raises ReportCalculated.
		/// </summary>
		public bool CalculateReport()
		{
			if (this.studio == null)
				throw new NotInitializedException();
			if (!this.studio.Connected)
				throw new NotLoggedInException();
			this.adapt.ClosePrintPreview(0);
			Torvodex.onVision.InteropSpreadsheet.AdaptOlap olap = this.adapt.GetOlap();
			if (olap.IsInViewMode())
			{
				this.adapt.Visible = false;
				if (olap.ChangeMode() != 0)
					throw new ReportCalcErrorException();
			}
			if (olap.ChangeMode() != 0)
				throw new ReportCalcErrorException();	
			if(!this.adapt.Visible)
				this.adapt.Visible = true;
			this.OnReportCalculated(new Guid(this.adapt.ReportGUID), this.adapt.ReportUniqueName);
			System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
			return true;
		}

		public PrintResult PrintReport(System.Drawing.Printing.PrinterSettings options)
		{
			return this.PrintReport(options, false);
		}

		/// <summary>
		/// Copies printer, file output, page range, copies and collation into the spreadsheet's
		/// print setup and turns both even-only and odd-only off; the report must be in view mode.
		/// </summary>
		public PrintResult PrintReport(System.Drawing.Printing.PrinterSettings options, bool overridePageSettings)
		{
			if (options == null)
				throw new ArgumentNullException("options");
			if (this.studio == null)
				throw new NotInitializedException();
			if (!this.studio.Connected)
				throw new NotLoggedInException();
			Torvodex.onVision.InteropSpreadsheet.IAdaptOlap olap = this.adapt.GetOlap();
			if (!olap.IsInViewMode())
				throw new ReportCalcErrorException();
			Torvodex.onVision.InteropSpreadsheet.IPrintSetup printSetup = this.adapt.PrintSetup;
			Torvodex.onVision.InteropSpreadsheet.Worksheet sheet = this.adapt.ActiveWorksheet;
			printSetup.Printer = options.PrinterName;
			printSetup.PrintToFile = options.PrintToFile;
			printSetup.PrintFileName = options.PrintFileName;
			printSetup.PageFrom = options.FromPage;
			printSetup.PageTo = options.ToPage;
			printSetup.Copies = (int)options.Copies;
			printSetup.SortPages = options.Collate;
			printSetup.OnlyEven = false;
			printSetup.OnlyUneven = false;
			if (overridePageSettings)
			{
				Torvodex.onVision.InteropSpreadsheet.IPageSetup pageSetup = sheet.PageSetup;
				// Landscape maps to 2 and portrait to 1; paper size and paper source pass their
				// raw kinds through unchanged.
				pageSetup.Orientation = options.DefaultPageSettings.Landscape ? (short)2 : (short)1;
				pageSetup.PaperSize = (short)options.DefaultPageSettings.PaperSize.RawKind;
				pageSetup.DefaultSource = options.DefaultPageSettings.PaperSource.RawKind;
				// Margins are stored in hundredths of a millimetre: a one-inch margin (100) gives
				// 25 mm, which becomes 2500.
				pageSetup.LeftMargin = 100 * ConvertInchToMM(options.DefaultPageSettings.Margins.Left);
				pageSetup.RightMargin = 100 * ConvertInchToMM(options.DefaultPageSettings.Margins.Right);
				pageSetup.TopMargin = 100 * ConvertInchToMM(options.DefaultPageSettings.Margins.Top);
				pageSetup.BottomMargin = 100 * ConvertInchToMM(options.DefaultPageSettings.Margins.Bottom);
				System.Runtime.InteropServices.Marshal.ReleaseComObject(pageSetup);
			}
			int result = sheet.Print();
			System.Runtime.InteropServices.Marshal.ReleaseComObject(sheet);
			System.Runtime.InteropServices.Marshal.ReleaseComObject(printSetup);
			System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
			// The spreadsheet's Print return code is cast straight to PrintResult.
			return (PrintResult)result;
		}

		/// <summary>
		/// A failed view-mode check still throws; only a failure while reading the sheet's XML
		/// becomes false, and in that case xml is left unchanged.
		/// </summary>
		public bool ExportReportToXml(ref string xml)
		{
			if (this.studio == null)
				throw new NotInitializedException();
			if (!this.studio.Connected)
				throw new NotLoggedInException();
			Torvodex.onVision.InteropSpreadsheet.IAdaptOlap olap = this.adapt.GetOlap();
			if (!olap.IsInViewMode())
				throw new ReportCalcErrorException();
			System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
			try
			{
				Torvodex.onVision.InteropSpreadsheet.Worksheet sheet = this.adapt.ActiveWorksheet;
				xml = sheet.GetReportXml().ToString();
				System.Runtime.InteropServices.Marshal.ReleaseComObject(sheet);
			}
			catch (Exception)
			{
				return false;
			}
			return true;
		}

		public bool ShowPageSetupDialog()
		{
			if (this.studio == null)
				throw new NotInitializedException();
			// Needs an assigned studio but does not check for a login or a calculated report.
			Torvodex.onVision.InteropSpreadsheet.IPageSetup pageSetup = this.adapt.ActiveWorksheet.PageSetup;
			bool result = pageSetup.ShowPageDialog();
			System.Runtime.InteropServices.Marshal.ReleaseComObject(pageSetup);
			return result;
		}

		public bool ShowPrintDialog(bool print)
		{
			if (this.studio == null)
				throw new NotInitializedException();
			if (!this.studio.Connected)
				throw new NotLoggedInException();
			Torvodex.onVision.InteropSpreadsheet.IAdaptOlap olap = this.adapt.GetOlap();
			if (!olap.IsInViewMode())
				throw new ReportCalcErrorException();
			System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
			Torvodex.onVision.InteropSpreadsheet.IPrintSetup printSetup = this.adapt.PrintSetup;
			bool result = printSetup.ShowPrintDialog();
			System.Runtime.InteropServices.Marshal.ReleaseComObject(printSetup);
			// Printing follows only if the dialog returned true and print was requested; the
			// result is then true only when Print returns 0.
			if (result && print)
			{
				Torvodex.onVision.InteropSpreadsheet.Worksheet sheet = this.adapt.ActiveWorksheet;
				result = sheet.Print() == 0;
				System.Runtime.InteropServices.Marshal.ReleaseComObject(sheet);
			}
			return result;
		}

		public bool ShowPrintPreview()
		{
			if (this.studio == null)
				throw new NotInitializedException();
			if (!this.studio.Connected)
				throw new NotLoggedInException();
			Torvodex.onVision.InteropSpreadsheet.IAdaptOlap olap = this.adapt.GetOlap();
			if (!olap.IsInViewMode())
				throw new ReportCalcErrorException();
			System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
			this.adapt.RemoveToolBarButtonGroups(false, true, false, false);
			return this.adapt.PrintPreview();
		}

		public void ClosePrintPreview()
		{
			if (this.studio == null)
				throw new NotInitializedException();
			if (!this.studio.Connected)
				throw new NotLoggedInException();
			Torvodex.onVision.InteropSpreadsheet.IAdaptOlap olap = this.adapt.GetOlap();
			if (!olap.IsInViewMode())
				throw new ReportCalcErrorException();
			System.Runtime.InteropServices.Marshal.ReleaseComObject(olap);
			this.adapt.ClosePrintPreview(0);
		}

		#endregion Public methods

		#region Events

		public event ReportActionDelegate ReportLoaded;
		
		public event ReportActionDelegate ReportCalculated;

        public event JumpDelegate JumpExecuted;

		#endregion Events

		#region Interface methods

		/// <summary>
		/// Xml goes through ExportReportToXml with its login and view-mode checks; any other format
		/// is passed to the spreadsheet as its integer value without those checks.
		/// </summary>
		public bool ExportReport(ExportFormat format, out string outputData)
		{
			if (format == ExportFormat.Xml)
			{
				outputData = null;
				return this.ExportReportToXml(ref outputData);
			}
			return this.adapt.ExportReport((int)format, out outputData);
		}

		#endregion Interface methods

		private void OnReportLoaded(Guid guid, string report)
		{
			if (this.ReportLoaded != null)
				this.ReportLoaded(this, new ReportActionEventArgs(guid, report));
		}

		private void OnReportCalculated(Guid guid, string report)
		{
			if (this.ReportCalculated != null)
				this.ReportCalculated(this, new ReportActionEventArgs(guid, report));
		}

		/// <summary>
		/// Returns true when JumpExecuted has no handler or no handler set Cancel.
		/// </summary>
		private bool OnJump(Guid guid, string report)
		{
			if (this.JumpExecuted != null)
			{
				JumpEventArgs e = new JumpEventArgs(guid, report);
				this.JumpExecuted(this, e);
				return !e.Cancel;
			}
			else
				return true;
		}

		private delegate void ExecuteJumpDelegate(Torvodex.Reporting.ObjectModel.onVision.IReportBase report);

		/// <summary>
		/// The spreadsheet's target name is looked up in the session's report catalog; an unknown
		/// report or a cancelled jump sets allow to false.
		/// </summary>
		private void adapt_ChangeReport(object sender, AxTorvodex.onVision.InteropSpreadsheet.IAdaptEvents_ChangeReportEvent e)
		{
			Torvodex.Reporting.ObjectModel.onVision.IReportBase report =
				studio.Session.Connection.Connection.ReportCatalog.RealReporting.FindReport(e.strReport);
			if (report == null)
			{
				e.allow = false;
				return;
			}
			if (this.OnJump(report.ID, report.UniqueName))
			{
				// BeginInvoke posts ExecuteJump to the control's message queue, so the load runs
				// after this event handler has returned.
				this.BeginInvoke(new ExecuteJumpDelegate(this.ExecuteJump), report);
			}
			else
				e.allow = false;
		}

		/// <summary>
		/// Loads like ShowReport(Guid): a failed load returns with the sheet still hidden, and a
		/// report that is not in view mode throws.
		/// </summary>
		private void ExecuteJump(Torvodex.Reporting.ObjectModel.onVision.IReportBase report)
		{
			if (!hasEngine)
				throw new NotInitializedException();
			this.adapt.Visible = false;
			if (!this.studio.COMApplication.LoadReportByID(this.engineID, report.ID.ToString()))
				return;
			if (!this.adapt.GetOlap().IsInViewMode())
				throw new ReportCalcErrorException();
			this.adapt.Visible = true;
			this.OnReportLoaded(report.ID, report.UniqueName);
		}

		/// <summary>
		/// The hasEngine guard keeps a repeated call, such as the direct call from the
		/// ApplicationStudio setter, from registering a second engine.
		/// </summary>
		private void studio_LoggedIn(object sender, EventArgs e)
		{
			if(!hasEngine)
			{
				this.engineID = this.studio.COMApplication.AddReportEngine(this.adapt.GetOcx());
				this.hasEngine = true;
			}
		}

		/// <summary>
		/// ApplicationStudio.Logout raises LoggedOut before it closes the session, so the engine is
		/// removed while the session is still open.
		/// </summary>
		private void studio_LoggedOut(object sender, EventArgs e)
		{
			this.adapt.Visible = false;
			if(hasEngine)
			{
				this.studio.COMApplication.RemoveReportEngine(this.engineID);
				this.hasEngine = false;
				this.engineID = 0;
			}
		}
	}
}
