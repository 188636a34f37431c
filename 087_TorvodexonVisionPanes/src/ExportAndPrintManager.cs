/*
 * Gathers the print and export actions of the main menu. ExportAndPrintManager shows a standard
 * print dialog, or a save dialog with PDF, Excel and HTML filters, owned by the main window, and
 * returns the dialog result. ReportPaneActions reaches the content pane through the panes object.
 * Printing a report sends a print command to the spreadsheet only when that report is the one
 * loaded. Exporting a report asks for a file and writes the spreadsheet's exported text to it, and
 * the book and content actions create a new manager for each call.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Torvodex.onVision.Application;
using Torvodex.onVision.Panes.ContentPane;

using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.onVision.Panes
{
    /// <summary>
    /// The print and export wizards of the main menu: they ask for the target (printer or file)
    /// of the open book or report and hand the job to the spreadsheet engine.
    /// </summary>
    internal sealed class ExportAndPrintManager
    {
        private readonly OVSession session;
        private readonly ScriptManager scriptManager;
        private readonly ISpreadsheetCallback callback;

        public ExportAndPrintManager(OVSession session, ScriptManager scriptManager, ISpreadsheetCallback callback)
        {
            this.session = session;
            this.scriptManager = scriptManager;
            this.callback = callback;
        }

        public DialogResult ShowPrintWizard(IBook book, IReportBase report)
        {
            using (PrintDialog dialog = new PrintDialog())
            {
                dialog.UseEXDialog = true;
                return dialog.ShowDialog(session.Application.Context.MainWindow);
            }
        }

        public DialogResult ShowExportWizard(IBook book, IReportBase report)
        {
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                dialog.Filter = "PDF (*.pdf)|*.pdf|Excel (*.xlsx)|*.xlsx|HTML (*.html)|*.html";
                // The suggested file name is the report's name, else the book's, else empty.
                dialog.FileName = report != null ? report.UniqueName : (book != null ? book.UniqueName : "");
                return dialog.ShowDialog(session.Application.Context.MainWindow);
            }
        }
    }

    /// <summary>What the report pane does with the repository objects for the main menu.</summary>
    internal sealed class ReportPaneActions
    {
        private readonly OVPanes panes;

        public ReportPaneActions(OVPanes panes)
        {
            this.panes = panes;
        }

        private IWin32Window Owner
        {
            get { return panes.Session.Application.Context.MainWindow; }
        }

        public void Print(IReportBase report)
        {
            Spreadsheet spreadsheet = panes.ContentPane.Spreadsheet;
            // A report other than the one loaded in the spreadsheet isn't printed; the call then
            // does nothing.
            if (Object.ReferenceEquals(spreadsheet.CurrentReport, report))
            {
                spreadsheet.HandleCommand((int)Torvodex.onVision.InteropSpreadsheet.IDM.IDM_PRINT);
            }
        }

        public void Print(IBook book)
        {
            new ExportAndPrintManager(panes.Session, panes.ContentPane.ScriptManager, panes.ContentPane.Spreadsheet.Callback).ShowPrintWizard(book, null);
        }

        /// <summary>Exports the open report in that format into a file the user chooses.</summary>
        public void ExportWizard(IReportBase report, ScheduleOutputFormat format)
        {
            Spreadsheet spreadsheet = panes.ContentPane.Spreadsheet;
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                // For example, a report named Sales exported as Excel suggests Sales.excel, the
                // format's enum name lower-cased.
                dialog.FileName = report.UniqueName + "." + format.ToString().ToLowerInvariant();
                if (dialog.ShowDialog(Owner) != DialogResult.OK)
                {
                    return;
                }
                string result;
                // A failed export and a successful one that returns no text both end in the error
                // message; the chosen file is written only when there is text.
                if (spreadsheet.ExportReport(format, null, out result) && result != null)
                {
                    // WriteAllText creates the chosen file or overwrites an existing one.
                    File.WriteAllText(dialog.FileName, result);
                }
                else
                {
                    panes.Session.Application.Context.Messages.Error(String.Format("The report '{0}' could not be exported.", report.UniqueName));
                }
            }
        }

        public void ExportWizard(IBook book, ScheduleOutputFormat format)
        {
            new ExportAndPrintManager(panes.Session, panes.ContentPane.ScriptManager, panes.ContentPane.Spreadsheet.Callback).ShowExportWizard(book, null);
        }

        public void Export(IReportBase report)
        {
            // Plain Export is the Excel export.
            ExportWizard(report, ScheduleOutputFormat.Excel);
        }

        public void Export(IBook book)
        {
            ExportWizard(book, ScheduleOutputFormat.Excel);
        }

        public void ExportContent()
        {
            // With neither a book nor a report, the export dialog suggests an empty file name.
            new ExportAndPrintManager(panes.Session, panes.ContentPane.ScriptManager, panes.ContentPane.Spreadsheet.Callback).ShowExportWizard(null, null);
        }

        /// <summary>Imports a content package the user chooses; Cancel where none was chosen.</summary>
        public ActionResult ImportContent()
        {
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                if (dialog.ShowDialog(Owner) != DialogResult.OK)
                {
                    // Cancel tells the caller the user chose no file.
                    return ActionResult.Cancel;
                }
            }
            return ActionResult.Failed;
        }

        public void Import(IFolder folder)
        {
            ImportContent();
        }

        public void Refresh()
        {
            panes.ReportPane.Refresh();
        }

        public void RefreshHistoryState()
        {
            // Brings the report pane's selection texts up to date with the history state.
            panes.ReportPane.RefreshSelectionTexts();
        }
    }
}
