/*
 * Keeps the main window's content area in step with what the report pane selects. Every
 * SetSelection overload ends in Show. Show closes any report still loaded in the spreadsheet
 * unless the new object is a report that isn't a book, drops back to the report view, stores the
 * selection, records it in the history and retitles the pane. A report is loaded into the
 * spreadsheet before Show runs, and a failed load shows nothing instead. CanDeselect asks through
 * CheckForSaving before a report is let go. The edit commands go to the spreadsheet, enabled only
 * with an open report and, for most of them, the definition view.
 */
using System;
using System.Windows.Forms;
using Torvodex.onVision.InteropSpreadsheet;
using Torvodex.Reporting.Base;

using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.Panes.ReportPane;

namespace Torvodex.onVision.Panes.ContentPane
{
    /// <summary>The scripts of the open report; designer users get the scripting selection.</summary>
    internal sealed class ScriptManager
    {
        /// <summary>
        /// Set by SetSelection and never cleared in this class.
        /// </summary>
        public bool SelectionSet { get; private set; }

        public void SetSelection()
        {
            SelectionSet = true;
        }
    }

    /// <summary>
    /// The content area of the main window: it opens what the report pane selects (a report in
    /// the spreadsheet, a book, a folder, scheduled tasks), keeps the history of opened objects
    /// and carries out the edit commands while it has the focus.
    /// </summary>
    public class ContentPane : UserControl
    {
        private readonly OVPanes panes;
        private readonly Spreadsheet spreadsheet;
        /// <summary>
        /// Fed by Show on every selection change; ContentHistory.Add skips nulls and a repeat of
        /// the current object.
        /// </summary>
        private readonly ContentHistory history = new ContentHistory();
        private readonly ScriptManager scriptManager = new ScriptManager();
        private readonly Label title;
        /// <summary>
        /// The object last passed to Show; null after a report failed to open.
        /// </summary>
        private object selection;
        /// <summary>
        /// Gates the editing commands; Show resets it to ReportView whenever the selection isn't a
        /// report that can stay loaded.
        /// </summary>
        private ViewMode mode = ViewMode.ReportView;
        /// <summary>
        /// Guards Dispose so the spreadsheet is disposed once even if Dispose(true) runs twice.
        /// </summary>
        private bool disposed;

        public ContentPane(OVPanes panes)
        {
            this.panes = panes;
            // The pane's spreadsheet is bound to the standard engine, the one Spreadsheets ties to
            // the main window.
            spreadsheet = new Spreadsheet(panes.Session, Spreadsheets.StandardEngineID);
            title = new Label();
            title.Dock = DockStyle.Top;
            Controls.Add(title);
            Dock = DockStyle.Fill;
        }

        internal Spreadsheet Spreadsheet { get { return spreadsheet; } }
        internal ContentHistory History { get { return history; } }
        internal ScriptManager ScriptManager { get { return scriptManager; } }

        public EngineID DefaultEngine { get { return spreadsheet.Engine; } }
        public EngineContextID DefaultContext { get { return spreadsheet.Context; } }

        /// <summary>The object the pane shows (catalog, folder, report, book, tasks).</summary>
        public object Selection { get { return selection; } }

        /// <summary>
        /// With a book selected this is null whatever the spreadsheet holds; otherwise it is the
        /// spreadsheet's loaded report, which is null for a folder or tasks because Show closed it.
        /// </summary>
        public IReportBase OpenedReport { get { return selection is IBook ? null : spreadsheet.CurrentReport; } }
        public IBook OpenedBook { get { return selection as IBook; } }
        public IScheduledTask OpenedTask { get { return selection as IScheduledTask; } }
        public bool PointOfViewsVisible { get; set; }
        public new bool ReadOnly { get; set; }

        public bool HasFocus
        {
            get { return ContainsFocus; }
        }

        public bool IsSelected(object o)
        {
            // Identity, not equality: an equal but different instance isn't the selection, and
            // null never is.
            return o != null && Object.ReferenceEquals(o, selection);
        }

        public void SetSelection(IReportCatalog catalog) { Show(catalog); }
        public void SetSelection(IFolder folder) { Show(folder); }
        public void SetSelection(IBookFolder folder) { Show(folder); }
        public void SetSelection(IScheduledTask task) { Show(task); }

        public void SetSelection(IScheduledTasks tasks, ReportPaneObjectType type)
        {
            Show(tasks);
        }

        public void SetSelection(IBook book)
        {
            // The loaded report is closed before the book is shown; Show would also close it, as
            // it never keeps a report for a book.
            spreadsheet.Close();
            Show(book);
        }

        /// <summary>Opens the report in the spreadsheet; a report the engine can't load leaves the pane empty.</summary>
        public void SetSelection(IReportBase report)
        {
            // A null report skips the load and reaches Show(null), which clears the pane like any
            // non-report.
            if (report != null && !spreadsheet.Open(report))
            {
                panes.Session.Application.Context.Messages.Error(String.Format("The report '{0}' could not be opened.", report.UniqueName));
                // Clears the selection so the title and selection no longer name the previous
                // object; the history skips the null.
                Show(null);
                return;
            }
            Show(report);
            // Only a successfully opened report is remembered as last used, and only when the
            // settings instance exists.
            if (report != null && Settings.Instance != null)
            {
                Settings.Instance.LastUsedReport = report.UniqueName;
            }
        }

        /// <summary>The view the report is shown in; the quick and definition views need an open report.</summary>
        public ViewMode SetMode(ViewMode newMode)
        {
            // For example, asking for DefinitionView with a folder selected keeps the old mode and
            // returns it, so the returned value is the mode actually in effect.
            if (newMode == ViewMode.ReportView || OpenedReport != null)
            {
                mode = newMode;
            }
            return mode;
        }

        public void OnSelectionEdited(object property, object value)
        {
            // The edited property and value aren't used; any edit only flags the loaded report as
            // modified, and Spreadsheet.MarkModified does nothing with no report loaded.
            spreadsheet.MarkModified();
        }

        public void UpdateSelection()
        {
            title.Text = NameOf(selection);
        }

        /// <summary>Whether the open report may be closed: unsaved changes are saved after asking.</summary>
        public bool CanDeselect(bool logout)
        {
            // The logout flag isn't read: either way the open report goes through the same save
            // prompt.
            return CheckForSaving(OpenedReport);
        }

        public bool CheckForSaving(IReportBase report)
        {
            // Nothing to ask when there is no report, when it isn't the one loaded in the
            // spreadsheet, or when the spreadsheet has no changes.
            if (report == null || !Object.ReferenceEquals(report, spreadsheet.CurrentReport) || !spreadsheet.IsModified)
            {
                return true;
            }
            Torvodex.Common.Controls.QuestionResult answer = panes.Session.Application.Context.Messages.Question(
                Torvodex.Reporting.Common.QuestionButtons.YesNoCancel, "Save the changes of '{0}'?", report.UniqueName);
            if (answer == Torvodex.Common.Controls.QuestionResult.Cancel)
            {
                return false;
            }
            // No lets the report go unsaved; Yes lets it go only if the save returns Successful,
            // so a failed or cancelled save keeps it open.
            return answer != Torvodex.Common.Controls.QuestionResult.Yes || spreadsheet.Save() == ActionResult.Successful;
        }

        public bool CheckForSaving(IBook book)
        {
            return true;
        }

        public void Save()
        {
            if (OpenedReport != null)
            {
                spreadsheet.Save();
            }
        }

        /// <summary>
        /// Each edit command is sent as its command id to the spreadsheet's engine control; the
        /// Update methods below decide when the menu offers them.
        /// </summary>
        public void DoCut() { spreadsheet.HandleCommand((int)IDM.IDM_CUT); }
        public void DoCopy() { spreadsheet.HandleCommand((int)IDM.IDM_COPY); }
        public void DoPaste(bool special) { spreadsheet.HandleCommand((int)(special ? IDM.IDM_PASTESPECIAL : IDM.IDM_PASTE)); }
        public void DoUndo() { spreadsheet.HandleCommand((int)IDM.IDM_UNDO); }
        public void DoRedo() { spreadsheet.HandleCommand((int)IDM.IDM_REDO); }
        public void DoSearch(bool replace) { spreadsheet.HandleCommand((int)(replace ? IDM.IDM_REPLACE : IDM.IDM_FIND)); }
        public void DoGoto() { spreadsheet.HandleCommand((int)IDM.IDM_GOTO); }

        /// <summary>
        /// Cut, paste, undo and redo are enabled only in the definition view of an open report;
        /// copy and goto need just an open report.
        /// </summary>
        public void UpdateCut(IUpdateCommandHandler handler) { handler.SetEnable(OpenedReport != null && mode == ViewMode.DefinitionView); }
        public void UpdateCopy(IUpdateCommandHandler handler) { handler.SetEnable(OpenedReport != null); }
        /// <summary>
        /// Paste also needs text on the clipboard, checked each time the menu state is updated.
        /// </summary>
        public void UpdatePaste(IUpdateCommandHandler handler, bool special) { handler.SetEnable(OpenedReport != null && mode == ViewMode.DefinitionView && Clipboard.ContainsText()); }
        public void UpdateUndo(IUpdateCommandHandler handler) { handler.SetEnable(OpenedReport != null && mode == ViewMode.DefinitionView); }
        public void UpdateRedo(IUpdateCommandHandler handler) { handler.SetEnable(OpenedReport != null && mode == ViewMode.DefinitionView); }
        /// <summary>
        /// Find works in any view; replace also needs the definition view.
        /// </summary>
        public void UpdateSearch(IUpdateCommandHandler handler, bool replace) { handler.SetEnable(OpenedReport != null && (!replace || mode == ViewMode.DefinitionView)); }
        public void UpdateGoto(IUpdateCommandHandler handler) { handler.SetEnable(OpenedReport != null); }

        internal static string NameOf(object o)
        {
            // Checked in this order, so an object that is both a report and a folder is named by
            // its UniqueName; anything else falls back to ToString, and null gives an empty
            // string.
            if (o is IReportBase)
            {
                return ((IReportBase)o).UniqueName;
            }
            if (o is IFolder)
            {
                return ((IFolder)o).Name;
            }
            if (o is Torvodex.Reporting.ObjectModel.IReportCatalog)
            {
                return ((Torvodex.Reporting.ObjectModel.IReportCatalog)o).Name;
            }
            return o == null ? string.Empty : o.ToString();
        }

        private void Show(object o)
        {
            // Any selection that isn't a report, books included, unloads the spreadsheet and
            // resets the mode; for a report SetSelection has already loaded it, so it stays.
            if (!(o is IReportBase) || o is IBook)
            {
                if (spreadsheet.CurrentReport != null)
                {
                    spreadsheet.Close();
                }
                mode = ViewMode.ReportView;
            }
            selection = o;
            // Recorded after the selection is set; while the history replays one of its own
            // entries, its Moving scope makes this a no-op.
            history.Add(o);
            UpdateSelection();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && !disposed)
            {
                disposed = true;
                // The spreadsheet is created by this pane, so the pane disposes it with itself.
                spreadsheet.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
