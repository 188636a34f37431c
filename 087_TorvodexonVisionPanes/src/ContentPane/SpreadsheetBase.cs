/*
 * Hosts a hidden spreadsheet ActiveX control bound to the native session for one engine, and
 * routes report loading, saving, export, page-setup transfer and style application through it. The
 * constructor builds the control inside an invisible panel, gives it the main window only for the
 * standard engine, and attaches the native session; Dispose destroys any loaded report and then
 * clears those bindings. Most methods obtain COM objects from the control (the OLAP object, the
 * active worksheet, its page setup) and release them in finally blocks. Several methods catch
 * exceptions, push them onto the application message stack and return false, null or Failed
 * instead. currentReport is set only by a successful load and is read by saving, styling and
 * option code.
 */
using System;
using System.Collections.Generic;
using Torvodex.Reporting.ObjectModel.onVision.Engine;
using AxTorvodex.onVision.InteropSpreadsheet;
using System.Windows.Forms;
using Torvodex.onVision.Application;
using Torvodex.Reporting.Common;
using Torvodex.onVision.InteropSpreadsheet;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Common.Controls;
using System.Runtime.InteropServices;
using Torvodex.onVision.Forms;
using Torvodex.Reporting.ObjectModel.onVision.XmlObjectModel;

namespace Torvodex.onVision.Panes.ContentPane
{
    internal class SpreadsheetBase : IDisposable
    {
        protected OVSession _session;
        /// <summary>
        /// The hosted control; it is set to null by Dispose, so any member used after disposal will
        /// throw.
        /// </summary>
        protected AxSpreadsheet adapt;
        protected EngineID id;
        protected ISpreadsheetCallback callback;
        /// <summary>
        /// Cleared at the start of every load attempt and by Dispose, and set only when a load
        /// succeeds. SaveReport, ApplyReportStyle and SetReportOptions dereference it without a
        /// null check, so they need a report to be loaded.
        /// </summary>
        protected IReportBase currentReport;

        public SpreadsheetBase(OVSession session, EngineID engineID)
        {
            _session = session;
            id       = engineID;

            // The BeginInit and EndInit pair completes the ActiveX initialization before any
            // method is called on the control.
            this.adapt = new AxSpreadsheet();
            ((System.ComponentModel.ISupportInitialize)(this.adapt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.adapt)).EndInit();
            // The control needs a parent with a created window handle; the panel supplies one
            // while both stay invisible.
            var panel = new Panel();
            panel.CreateControl();
            adapt.Parent     = panel;
            panel.Visible    = false;
            adapt.Visible    = false;

            // Only the standard engine is tied to the main window, and Dispose clears it under the
            // same condition.
            if (id.Equals(Spreadsheets.StandardEngineID))
                this.adapt.SetMainWnd(_session.Application.Context.MainWindow.Handle.ToInt32());

            // Binds the control to the native session for this engine; Dispose undoes this by
            // passing 0 for the same engine.
            this.adapt.SetSession(_session.Application.Callbacks.Native.GetNativeSession().ToInt32(), id.ToUnmanaged());

            callback     =  _session.Application.Callbacks.GetSpreadsheetCallback(id);
        }

         /// <summary>
         /// The report is destroyed while the session is still attached, and the window and session
         /// are unbound before the control itself is disposed.
         /// </summary>
         public virtual void Dispose()
        {
            if (currentReport != null)
            {
                this.adapt.DestroyReport();
                this.currentReport = null;
            }

            this.callback = null;

            if (id.Equals(Spreadsheets.StandardEngineID))
                this.adapt.SetMainWnd(0);

            this.adapt.SetSession(0, id.ToUnmanaged());

            this.adapt.Dispose();
            this.adapt = null;
        }

        public EngineID Engine { get { return id; } }
		/// <summary>
		/// Built anew on each read from the engine's current ActualPage, so it reflects whatever
		/// page is active at that moment.
		/// </summary>
		public EngineContextID Context { get { return new EngineContextID(id, _session.Connection.Connection.ReportCatalog.RealReporting.Engines[id].ActualPage); } }
        public Object Control { get { return this.adapt.GetOcx(); } }
        public IntPtr Handle { get { return this.adapt.Handle; } }
        public Object Olap { get { return this.adapt.GetOlap(); } }
        public OVSession Session { get { return this._session; } }
        public IReportBase CurrentReport { get { return this.currentReport; } }
        public bool AutoCalculate { get { return this.adapt.AutoCalculate; } set { this.adapt.AutoCalculate = value; } }

        public bool AllowUpdate { 
            get { return this.adapt.CtlUpdate;  }
            set {
                // Writes to the control only when the value actually changes.
                if (this.adapt.CtlUpdate != value)
                    this.adapt.CtlUpdate = value;
            }
        }

        public ISpreadsheetCallback Callback { get { return this.callback; } }
        /// <summary>
        /// Destroys any existing report first, so a failed load leaves nothing loaded. A null
        /// report returns true with no report loaded. It returns false when the repository load
        /// reports failure or throws; the load is timed through the application log.
        /// </summary>
        public virtual bool LoadRawReport(IReportBase report)
        {
            AdaptOlap olap = this.adapt.GetOlap();

            try
            {
                this.adapt.DestroyReport();
                this.currentReport = null;

                if (report == null)
                    return true;

                using (_session.Application.Context.ApplicationLog.Time(TimeId.FrontEndSpreadsheetReportLoad,
                                                                         "Loading raw report '{0} ({1})'",
                                                                         report.UniqueName,
                                                                         report.ID))
                {
                    IntPtr lst = this._session.Application.Callbacks.Native.GetNativeListManager();
                    if (olap.LoadReportFromRepository(lst.ToInt32(), report.ID.ToString(), report.UniqueName))
                    {
                        this.currentReport = report;
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                this.Messages.Stack.Add(ex);
            }
            finally
            {
                // Runs on every path, including the early return for a null report, so the OLAP
                // reference is always released.
                Marshal.ReleaseComObject(olap);
            }

            return false;
        }

        /// <summary>
        /// Updates are switched off during the save and the previous setting is restored in
        /// finally. Nothing is written unless the report is modified or force is true; an
        /// unmodified, unforced report returns Successful at once.
        /// </summary>
        public virtual ActionResult SaveReport(bool force)
        {
            AdaptOlap olap = this.adapt.GetOlap();
            bool update    = this.AllowUpdate;
            this.AllowUpdate = false;

            try
            {
                if (olap.IsModified() || force)
                {
                    // A report in view mode must first switch mode; a nonzero result from
                    // ChangeMode aborts with Failed.
                    if (olap.IsInViewMode() && olap.ChangeMode() != 0)
                        return ActionResult.Failed;

                    Boolean canceled = false;
                    // Library reports pass 1 and all other types pass 0. If the save fails, the
                    // canceled flag decides between Cancel and Failed.
                    if (!olap.SaveReport((currentReport.Type == ReportType.LibraryReport) ? 1 : 0, ref canceled))
                        return (canceled) ? ActionResult.Cancel : ActionResult.Failed;

                    // Clearing the modified flag means the next unforced save is a no-op until
                    // something changes.
                    olap.SetModified(false);
                }

                return ActionResult.Successful;
            }
            catch (Exception ex)
            {
                Messages.Stack.Add(ex);
            }
            finally
            {
                this.AllowUpdate = update;
                Marshal.ReleaseComObject(olap);
            }

            return ActionResult.Failed;
        }

        /// <summary>
        /// Returns null when the worksheet yields no string or when an exception was caught.
        /// </summary>
        public string GetReportXml()
        {
            IWorksheet worksheet = this.adapt.ActiveWorksheet;

            try
            {
                object result = worksheet.GetReportXml();
                if ((result != null) && (result is string))
                    return result as string;
            }
            catch (Exception ex)
            {
                Messages.Stack.Add(ex);
            }
            finally
            {
                Marshal.ReleaseComObject(worksheet);
            }

            return null;
        }

        /// <summary>
        /// Delegates to the engine callback; an exception is recorded and reported as false.
        /// </summary>
        public bool GetReportDependencies(ContextObjectIDManager updater)
        {
            try
            {
                return this.callback.GetReportDependencies(updater);
            }
            catch (Exception ex)
            {
                Messages.Stack.Add(ex);
            }

            return false;
        }

        public bool UpdateReportDependencies(ContextObjectIDManager updater, bool generateNewObjectIDs)
        {
            try
            {
                if (this.callback.UpdateReportDependencies(updater, generateNewObjectIDs))
                    return true;
            }
            catch (Exception ex)
            {
                Messages.Stack.Add(ex);
            }

            return false;
        }

        /// <summary>
        /// Excel and ExcelXml map to export codes 1 and 2 on the control. Html is handled by the
        /// export dialog callback, and any other format returns false with result left null.
        /// </summary>
        public bool ExportReport(ScheduleOutputFormat format, TaskExportOptions options, out string result)
        {
            result = null;

            switch (format)
            {
                case ScheduleOutputFormat.Excel: 
                    return this.adapt.ExportReport(1, out result);

                case ScheduleOutputFormat.ExcelXml:
                    return this.adapt.ExportReport(2, out result);

                case ScheduleOutputFormat.Html:
                    // GetIDispatchForObject adds a reference to the pointer; the Marshal.Release
                    // in finally balances it even when the dialog throws.
                    IntPtr dispIntPtr = Marshal.GetIDispatchForObject(this.adapt.GetOcx());

                    try
                    {
                        return _session.Application.Callbacks.Dialogs.ExportReportToHtml(dispIntPtr, options, out result);
                    }
                    finally
                    {
                        Marshal.Release(dispIntPtr);
                    }
            }

            return false;
        }

        /// <summary>
        /// Pushes the report's settings into the OLAP object before reading, which needs a loaded
        /// report. Exceptions are not caught here; they reach the caller after the COM objects are
        /// released.
        /// </summary>
        public void GetPageSetup(IBookReportLayout reportLayout)
        {
            IWorksheet worksheet = this.adapt.ActiveWorksheet;
            AdaptOlap olap       = this.adapt.GetOlap();
            IPageSetup pageSetup = worksheet.PageSetup;

            try
            {
                this.SetReportOptions(olap);

                // A paper size of 0 falls back to the default size instead of being looked up.
                reportLayout.PaperSize             = (pageSetup.PaperSize != 0) ? PaperSizes.Find(pageSetup.PaperSize) : PaperSizes.DefaultSize;
                reportLayout.Landscape             = pageSetup.Orientation == 2;
                reportLayout.CenterHorizontally    = pageSetup.CenterHorizontally;
                reportLayout.CenterVertically      = pageSetup.CenterVertically;
                // The control stores margins in hundredths. Dividing by 100 and rounding to even
                // turns 1250 into 12.5 and then 12.
                reportLayout.Margins.Left          = (int)Math.Round(pageSetup.LeftMargin / 100.0);
                reportLayout.Margins.Right         = (int)Math.Round(pageSetup.RightMargin / 100.0);
                reportLayout.Margins.Top           = (int)Math.Round(pageSetup.TopMargin / 100.0);
                reportLayout.Margins.Bottom        = (int)Math.Round(pageSetup.BottomMargin / 100.0);
                reportLayout.HeaderMargin          = (int)Math.Round(pageSetup.HeaderMargin / 100.0);
                reportLayout.FooterMargin          = (int)Math.Round(pageSetup.FooterMargin / 100.0);
                reportLayout.Header.Text           = pageSetup.Header;
                reportLayout.Header.Separator      = pageSetup.PrintHeaderLine;
                reportLayout.Footer.Text           = pageSetup.Footer;
                reportLayout.Footer.Separator      = pageSetup.PrintFooterLine;
                reportLayout.PrintGrid             = pageSetup.PrintGridLines;
                reportLayout.PrintRowsHeader       = pageSetup.PrintRowTitle;
                reportLayout.RowsHeaderOnFirstPage = pageSetup.PrintRowTitleFirstPageOnly;
                reportLayout.PrintColumnsHeader    = pageSetup.PrintColumnTitle;
                reportLayout.ColumnsHeaderOnFirstPage = pageSetup.PrintColumnTitleFirstPageOnly;
                reportLayout.CellArea              = pageSetup.PrintRange;
                reportLayout.RowsToRepeat          = pageSetup.PrintTitleRows;
                reportLayout.ColumnsToRepeat       = pageSetup.PrintTitleColumns;
                reportLayout.ScaleMode             = (ScalingMode)pageSetup.ScaleMode;
                reportLayout.ScaleFactor           = pageSetup.ScaleFactor;
            }
            finally
            {
                // The page setup is released only if present, while the worksheet and OLAP object
                // are released unconditionally.
                if (pageSetup != null)
                    Marshal.ReleaseComObject(pageSetup);

                Marshal.ReleaseComObject(worksheet);
                Marshal.ReleaseComObject(olap);
            }
        }

        /// <summary>
        /// The inverse of GetPageSetup: each margin is multiplied by 100, so 12 becomes 1200. A
        /// value read as 1250 therefore comes back as 1200 after a round trip.
        /// </summary>
        public void SetPageSetup(IBookReportLayout reportLayout)
        {
            AdaptOlap olap       = this.adapt.GetOlap();
            IWorksheet worksheet = this.adapt.ActiveWorksheet;
            IPageSetup pageSetup = worksheet.PageSetup;

            try
            {
                pageSetup.PaperSize       = (short)reportLayout.PaperSize.RawKind;
                // The control uses 2 for landscape and 1 for portrait, matching the test in
                // GetPageSetup.
                pageSetup.Orientation     = (reportLayout.Landscape) ? (short)2 : (short)1;
                pageSetup.CenterHorizontally = reportLayout.CenterHorizontally;
                pageSetup.CenterVertically= reportLayout.CenterVertically;
                pageSetup.LeftMargin      = (float)(reportLayout.Margins.Left * 100);
                pageSetup.RightMargin     = (float)(reportLayout.Margins.Right * 100);
                pageSetup.TopMargin       = (float)(reportLayout.Margins.Top * 100); 
                pageSetup.BottomMargin    = (float)(reportLayout.Margins.Bottom * 100); 
                pageSetup.HeaderMargin    = (float)(reportLayout.HeaderMargin * 100);
                pageSetup.FooterMargin    = (float)(reportLayout.FooterMargin * 100);
                pageSetup.Header          = reportLayout.Header.Text;
                pageSetup.PrintHeaderLine = reportLayout.Header.Separator;
                pageSetup.Footer          = reportLayout.Footer.Text;
                pageSetup.PrintFooterLine = reportLayout.Footer.Separator;
                pageSetup.PrintGridLines  = reportLayout.PrintGrid;
                pageSetup.PrintRowTitle   = reportLayout.PrintRowsHeader;
                pageSetup.PrintRowTitleFirstPageOnly = reportLayout.RowsHeaderOnFirstPage;
                pageSetup.PrintColumnTitle = reportLayout.PrintColumnsHeader;
                pageSetup.PrintColumnTitleFirstPageOnly = reportLayout.ColumnsHeaderOnFirstPage;
                pageSetup.PrintRange      = reportLayout.CellArea;
                pageSetup.PrintTitleRows  = reportLayout.RowsToRepeat;
                pageSetup.PrintTitleColumns = reportLayout.ColumnsToRepeat;
                pageSetup.SetScale((short)reportLayout.ScaleMode, reportLayout.ScaleFactor);

                // The report is flagged as modified only outside view mode, so SaveReport will
                // then pick up the change.
                if (!olap.IsInViewMode())
                    olap.SetModified(true);
            }
            finally
            {
                if (pageSetup != null)
                    Marshal.ReleaseComObject(pageSetup);

                Marshal.ReleaseComObject(worksheet);
                Marshal.ReleaseComObject(olap);
            }
        }

        /// <summary>
        /// Chooses the style according to the report type. Any other type leaves the style null,
        /// which clears the template name and sets the use flag to 0.
        /// </summary>
        public void ApplyReportStyle()
        {
            IReportStyle style = null;
            switch (currentReport.Type)
            {
                case ReportType.Report:
                    style = (currentReport as IReport).Style;
                    break;

                case ReportType.ReportTemplate:
                    style = (currentReport as IReportTemplate).Style;
                    break;

                case ReportType.ReportLink:
                case ReportType.ReportLibraryLink:
                    style = (currentReport as IReportLink).Style;
                    break;
            }

            this.adapt.ReportTemplate   = (style != null) ? style.UniqueName : "";
            this.adapt.UseReportTemplate = (style != null) ? 1 : 0;
        }

        /// <summary>
        /// The style is applied first so that the copy command works against the current report's
        /// template.
        /// </summary>
        public void CopyStyles()
        {
            this.ApplyReportStyle();
            this.adapt.HandleCommand((int)IDM.IDM_COPYSTYLES);
        }

        /// <summary>
        /// Maps the report settings onto five OLAP parameters. Two enum comparisons become
        /// booleans, and the effective writeback behavior is passed as an int.
        /// </summary>
        protected void SetReportOptions(IAdaptOlap olap)
        {
            olap.SetOlapParams(currentReport.Settings.CalculateActionConditions
                             , (currentReport.Settings.CalculationMode == ReportCalculationMode.Calculated)
                             , (currentReport.Settings.CalculationArea == ReportCalculationArea.ObservationsOnly)
                             , currentReport.Settings.UseImmediateWriteback
                             ,(int)currentReport.Settings.WritebackBehaviorEffective);
        }

        /// <summary>
        /// The sink that receives every exception caught in this class.
        /// </summary>
        protected Torvodex.Reporting.Common.IApplicationMessages Messages { get { return _session.Application.Context.Messages; } }
    }
}
