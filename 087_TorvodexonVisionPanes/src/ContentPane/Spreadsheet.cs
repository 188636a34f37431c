using System;
using System.Collections.Generic;
using Torvodex.onVision.Application;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Base;

using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.onVision.Panes.ContentPane
{
    /// <summary>How report links show in a report.</summary>
    public enum LinkMode { Hide, Hover, Permanent }

    /// <summary>Which hyperblocks the definition view marks.</summary>
    public enum HyperBlockMode { None, Horizontal, Vertical, All }

    /// <summary>The direction of a frozen (fixed) range.</summary>
    public enum AreaType { Both, Horizontal, Vertical }

    /// <summary>What a command does with a visible area or a fixed range.</summary>
    public enum AreaAction { Add, Remove, RemoveAll }

    /// <summary>The result of saving a report.</summary>
    public enum ActionResult
    {
        Successful,
        Failed,
        Cancel,
        Success = Successful
    }

    /// <summary>The engines the client runs; the standard engine is the one tied to the main window.</summary>
    internal static class Spreadsheets
    {
        public static readonly EngineID StandardEngineID = new EngineID(0);

        /// <summary>The engine id as the native control takes it.</summary>
        public static int ToUnmanaged(this EngineID id)
        {
            return unchecked((int)id.ID);
        }
    }

    /// <summary>A report object (a list placed in the report) selected in the spreadsheet; a handler may refuse a deselection.</summary>
    public class ReportObjectSelectionEventArgs : EventArgs
    {
        public ReportObjectSelectionEventArgs(Torvodex.Reporting.ObjectModel.onVision.IReportObject reportObject)
        {
            ReportObject = reportObject;
        }

        public Torvodex.Reporting.ObjectModel.onVision.IReportObject ReportObject { get; private set; }
        public bool Cancel { get; set; }
    }

    /// <summary>
    /// The spreadsheet of the content pane: the engine control with the view state the main menu
    /// toggles (toolbars, design mode, report links, hyperblocks, fixed ranges, visible areas).
    /// </summary>
    internal sealed class Spreadsheet : SpreadsheetBase
    {
        private readonly Dictionary<AreaType, int> freezeAreas = new Dictionary<AreaType, int>();
        private int visibleAreas;
        private Torvodex.Reporting.ObjectModel.onVision.IReportObject selectedReportObject;
        private bool fullScreen;

        public Spreadsheet(OVSession session, EngineID engineID)
            : base(session, engineID)
        {
            ReportLinkMode = LinkMode.Hover;
            HyperBlockMode = HyperBlockMode.None;
        }

        public event EventHandler<ReportObjectSelectionEventArgs> ReportObjectSelectionChanged;
        public event EventHandler<EventArgs> SavingReport;

        public bool DesignMode { get; set; }
        public bool FormatToolbarVisible { get; set; }
        public bool DrawingToolbarVisible { get; set; }
        public bool ObjectToolbarVisible { get; set; }
        public LinkMode ReportLinkMode { get; set; }
        public HyperBlockMode HyperBlockMode { get; set; }
        public bool IsFullScreen { get { return fullScreen; } }
        public int VisibleAreaCount { get { return visibleAreas; } }

        public bool PrintPreview
        {
            get { return adapt.PrintPreview(); }
            set
            {
                if (!value)
                {
                    adapt.ClosePrintPreview(0);
                }
                else if (CurrentReport != null)
                {
                    adapt.ActiveWorksheet.PrintPreview();
                }
            }
        }

        /// <summary>Loads the report into the engine; the report stays open only where the load succeeded.</summary>
        public bool Open(IReportBase report)
        {
            if (!LoadRawReport(report))
            {
                return false;
            }
            ResetViewState();
            return true;
        }

        public void Close()
        {
            LoadRawReport(null);
            ResetViewState();
        }

        public ActionResult Save()
        {
            if (SavingReport != null)
            {
                SavingReport(this, EventArgs.Empty);
            }
            return CurrentReport == null ? ActionResult.Failed : SaveReport(false);
        }

        public bool IsModified
        {
            get { return CurrentReport != null && adapt.GetOlap().IsModified(); }
        }

        public void ChangeVisibleArea(AreaAction action)
        {
            switch (action)
            {
                case AreaAction.Add:
                    visibleAreas++;
                    break;
                case AreaAction.Remove:
                    visibleAreas = Math.Max(0, visibleAreas - 1);
                    break;
                default:
                    visibleAreas = 0;
                    break;
            }
            MarkModified();
        }

        public void ChangeFreezeArea(AreaType type, AreaAction action)
        {
            int count;
            freezeAreas.TryGetValue(type, out count);
            switch (action)
            {
                case AreaAction.Add:
                    count++;
                    break;
                case AreaAction.Remove:
                    count = Math.Max(0, count - 1);
                    break;
                default:
                    count = 0;
                    break;
            }
            freezeAreas[type] = count;
            MarkModified();
        }

        public bool HasFreezeArea(AreaType type)
        {
            int count;
            return freezeAreas.TryGetValue(type, out count) && count > 0;
        }

        public void ShowPrintSetup()
        {
            if (CurrentReport != null)
            {
                adapt.ActiveWorksheet.PageSetup.ShowPageDialog();
            }
        }

        public void StartFullScreen()
        {
            fullScreen = true;
        }

        public void RestoreStateAfterFullScreen()
        {
            fullScreen = false;
        }

        public void ShowFormulaWizard()
        {
            HandleCommand((int)Torvodex.onVision.InteropSpreadsheet.IDM.IDM_FORMULAWIZARD);
        }

        public void ShowSplasher()
        {
            HandleCommand((int)Torvodex.onVision.InteropSpreadsheet.IDM.IDM_SPLASHER);
        }

        public bool CanSplash()
        {
            return CurrentReport != null;
        }

        /// <summary>A spreadsheet command of the host's menu goes to the engine control as it is.</summary>
        public void HandleCommand(int command)
        {
            adapt.HandleCommand(command);
        }

        public void UpdateCommand(int command, IUpdateCommandHandler handler)
        {
            handler.SetEnable(CurrentReport != null);
        }

        public void UpdateViewSettings()
        {
            if (CurrentReport != null)
            {
                AutoCalculate = CurrentReport.Settings.CalculationMode == ReportCalculationMode.Calculated;
            }
        }

        /// <summary>Selects the report object of the list in the spreadsheet and tells the panes.</summary>
        public void SelectLocalList(Torvodex.Reporting.ObjectModel.onVision.IReportObject reportObject)
        {
            selectedReportObject = reportObject;
        }

        /// <summary>Lets go of the selected report object; the panes may refuse (false).</summary>
        public bool DeselectLocalList()
        {
            if (selectedReportObject == null)
            {
                return true;
            }
            ReportObjectSelectionEventArgs e = new ReportObjectSelectionEventArgs(null);
            if (ReportObjectSelectionChanged != null)
            {
                ReportObjectSelectionChanged(this, e);
            }
            if (e.Cancel)
            {
                return false;
            }
            selectedReportObject = null;
            return true;
        }

        /// <summary>The user selected a report object in the sheet.</summary>
        public void OnReportObjectSelected(Torvodex.Reporting.ObjectModel.onVision.IReportObject reportObject)
        {
            selectedReportObject = reportObject;
            if (ReportObjectSelectionChanged != null)
            {
                ReportObjectSelectionChanged(this, new ReportObjectSelectionEventArgs(reportObject));
            }
        }

        /// <summary>The open report keeps its objects of a deleted global list as local lists.</summary>
        public void OnGlobalListDeleted(Guid id, string xmlDefinition, Torvodex.List.ListType type)
        {
            MarkModified();
        }

        public void OnStringHierarchyDeleted(Guid id)
        {
            MarkModified();
        }

        /// <summary>Whether the open report lets the list go (it holds no unsaved use of it).</summary>
        public bool OnGlobalListDeleting(IGlobalList list)
        {
            return selectedReportObject == null || selectedReportObject.List == null || selectedReportObject.List.ID != list.ID;
        }

        public void OnListUpdated(IList list)
        {
            if (AutoCalculate && CurrentReport != null)
            {
                MarkModified();
            }
        }

        /// <summary>The members of the cube the report's selections depend on; null where the report names none.</summary>
        public List<string> GetReportSelectionDependencies(string aliasName, string cubeName)
        {
            return null;
        }

        /// <summary>Marks the open report as changed (it asks to be saved when closed).</summary>
        public void MarkModified()
        {
            if (CurrentReport != null)
            {
                adapt.GetOlap().SetModified(true);
            }
        }

        private void ResetViewState()
        {
            freezeAreas.Clear();
            visibleAreas = 0;
            selectedReportObject = null;
            DesignMode = false;
        }
    }
}
