/*
 * Coordinates the panes of a reporting client. One collapsible container stacks the report,
 * database and utility panes. The property, list-designer and preview panes are each wrapped in a
 * control holder, and a content pane shows the opened item. CreatePanes builds the panes after the
 * constructor has initialised Settings, and Dispose saves the layout back to Settings before
 * tearing the panes down. Selection events from every pane run through handlers that keep the last
 * selected object, list and report object in shared fields. SetPanesObject then pushes that object
 * into the designer, property and preview panes, with _suspendSelectionEvents blocking re-entry
 * while code selects nodes itself. HandleCommand and UpdateCommand route main-window commands and
 * their enabled and checked states.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Torvodex.DWCommon.ObjectModel;
using AlnoLix.ObjectModel;
using AlnoLix.ObjectModels.Scripting.Interfaces;
using Torvodex.List.Designers;
using Torvodex.Olap.ObjectModel;
using Torvodex.onVision.Application;
using Torvodex.onVision.Forms;
using Torvodex.onVision.Forms.ReportWizard;
using Torvodex.onVision.Forms.Settings;
using Torvodex.onVision.Panes.ContentPane;
using Torvodex.onVision.Panes.ReportBookExecution;
using Torvodex.onVision.Panes.ReportPane;
using Torvodex.Reporting.CollapsiblePanels;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.ObjectModel.onVision.Engine;
using Torvodex.Reporting.ObjectModel.onVision.Schedule;
using Torvodex.Reporting.ObjectModel.onVision.Scripting;
using Torvodex.Reporting.Panes;
using Torvodex.Reporting.Panes.DatabasePane;
using Torvodex.Reporting.Panes.DatabasePane.OnVision;
using Torvodex.Reporting.Panes.Events;
using Torvodex.Reporting.Panes.Events.Scripting;
using Torvodex.Reporting.Panes.UtilityPane;
using Torvodex.Reporting.Forms;
using Torvodex.Reporting.Forms.Settings;

namespace Torvodex.onVision.Panes
{
    /// <summary>
    /// Owns every pane instance and mediates between them, so the panes never talk to each other
    /// directly. Call CreatePanes before anything else, because Dispose and most handlers use the
    /// container, the content pane and the callbacks without checking them for null. Only designer
    /// users get the database, utility, property, list-designer and preview panes. For other users
    /// those fields stay null, and the code reaches them only behind session.IsDesignerUser or null
    /// checks.
    /// </summary>
    public class OVPanes : IDisposable
    {
        private enum CommandIDs
        {
            DockUndock = 0,
            AutoCollapse = 1,
            Hide = 2
        }

        /// <summary>
        /// Identifies a pane in the PaneVisibleChanged, SetTitle and Docking events and in
        /// ActivatePane. ReportingPane and ReportCatalog both resolve to the report pane's
        /// collapsible panel in ActivatePane.
        /// </summary>
        public enum Panes
        {
            ReportingPane,
            PropertyPane,
            DesignerPane,
            PreviewPane,
            ReportCatalog,
            DatabasePane,
            UtilityPane
        }

        /// <summary>
        /// Created last in CreatePanes and disposed in Dispose before any pane is destroyed.
        /// </summary>
        private SubSystemCallbacks callbacks;
        /// <summary>
        /// Vertical container that stacks the report, database and utility panels. It is returned
        /// as RepositoryExplorerPaneControl, and disposing it disposes the panels added to it as
        /// child controls.
        /// </summary>
        private CollapsiblePanelContainer reportingPanes;
        private CollapsiblePanel panelReportPane;
        private CollapsiblePanel panelDatabasePane;
        private CollapsiblePanel panelUtilityPane;
        private ReportPane.ReportPane reportPane;
        private OnVisionDatabasePane databasePane;
        private UtilityPane utilityPane;
        /// <summary>
        /// Holders wrap the property, designer and preview panes for the host window. They stay
        /// null for non-designer users.
        /// </summary>
        private ControlHolder propertyPaneHolder;
        private Torvodex.Reporting.Forms.PropertiesPane propertyPane;
        private ContentPane.ContentPane contentPane;
        private ControlHolder listDesignerHolder;
        private ListDesignerContainer listDesigner;

        private ControlHolder previewPaneHolder;
        private Torvodex.Reporting.Controls.ElementPreview previewPane;
        private OVSession session;
        /// <summary>
        /// Changed only through SetViewMode, which stores the mode the content pane reports back,
        /// so it can differ from the mode that was requested.
        /// </summary>
        private ViewMode mode;
        /// <summary>
        /// One-shot override of the selection mode. LoadStartupContent sets it before a lazy
        /// select, and HandleReportPaneSelection clears it in a finally block, so only the next
        /// report pane selection is treated as single-click.
        /// </summary>
        private bool forceReportPaneSelection;

        /// <summary>
        /// Guards Dispose so that the save-and-destroy sequence runs at most once.
        /// </summary>
        private bool disposed = false;

        /// <summary>
        /// The list and report object of the last report object selected in the spreadsheet.
        /// ReportingPaneVisible replays them when the panes are shown again.
        /// HandleReportPaneSelection and InvalidateLastSetObject clear them.
        /// </summary>
        private IList _lastList = null;
        private IReportObject _lastReportObject = null;
        /// <summary>
        /// Pane that last raised a selection change. ReportingPane_SelectionChanging uses it to
        /// clear the other pane when the user moves between the database and utility panes.
        /// </summary>
        private Pane _lastSelectedPane;
        /// <summary>
        /// Most recent object pushed into the panes. The visibility setters replay it into a pane
        /// that becomes visible, and DelectList tests it to decide whether there is a list to
        /// release.
        /// </summary>
        private object _lastSetObject;
        /// <summary>
        /// Set while code selects or deselects nodes itself, so that the database and utility pane
        /// selection handlers ignore the events this produces instead of recursing.
        /// </summary>
        private bool _suspendSelectionEvents;
        /// <summary>
        /// Normally true. It is held false while a report object drives the selection, so that
        /// DelectList keeps the database and utility pane selections that belong to that object.
        /// </summary>
        private bool _deselectOld = true;
        /// <summary>
        /// Outcome of the last SetListDesignerObject call. It is false when the list designer
        /// refused to release or accept a list.
        /// </summary>
        private bool _listSuccesfullySet = true;

        /// <summary>
        /// Settings.Init must run here, before CreatePanes, because pane creation reads
        /// Settings.Instance. Dispose calls Settings.Dispose to close it again.
        /// </summary>
        public OVPanes(OVSession _session)
        {
            session = _session;
            forceReportPaneSelection = false;
            Settings.Init(session.Connection.Connection);
        }

        #region Public methods
        /// <summary>
        /// Creation order matters. The report pane creates the container that the database and
        /// utility panels are added to, and the content pane supplies DefaultEngine to the
        /// UtilityPane constructor. Layout changes stay off while the saved sizes and expand states
        /// are applied, and one UpdatePanelPositions call afterwards lays the panels out with all
        /// the values in place.
        /// </summary>
        public void CreatePanes()
        {
            CreateReportPane();
            CreateContentPane();

            // Non-designer users get only the report and content panes, and every other pane field
            // stays null.
            if (session.IsDesignerUser)
            {
                CreateDatabasePane();
                CreateUtilityPane();
                CreatePropertyPane();
                CreateListDesigner();
                CreatePreviewPane();

                reportingPanes.AllowLayoutChanges = false;
                reportingPanes.AutoCollapse = Settings.Instance.AutoCollapseReportingPanes;

                // Restore New Expanded Size
                panelReportPane.RelativeSizeToParent = Settings.Instance.ReportPaneSize;
                panelDatabasePane.RelativeSizeToParent = Settings.Instance.DatabasePaneSize;
                panelUtilityPane.RelativeSizeToParent = Settings.Instance.UtilityPaneSize;

                // Restore New Expanded State
                panelReportPane.PanelExpandState = (Settings.Instance.ReportPaneExpanded ? PanelExpandState.Expanded : PanelExpandState.Collapsed);
                panelDatabasePane.PanelExpandState = (Settings.Instance.DatabasePaneExpanded ? PanelExpandState.Expanded : PanelExpandState.Collapsed);
                panelUtilityPane.PanelExpandState = (Settings.Instance.UtilityPaneExpanded ? PanelExpandState.Expanded : PanelExpandState.Collapsed);

                reportingPanes.AllowLayoutChanges = true;
                reportingPanes.UpdatePanelPositions();
            }

            // Callbacks are created only after all panes exist.
            callbacks = new SubSystemCallbacks(session);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Sets the flag first so that repeated calls do nothing. The layout is read into Settings
        /// before any pane is destroyed, because the destroy methods null the panel fields that the
        /// save reads. Panes are destroyed in reverse dependency order, and Settings is disposed
        /// last after the values have been written.
        /// </summary>
        protected void Dispose(bool disposing)
        {
            if (!disposed)
            {
                disposed = true;

                // Save OV Pane Configuration    
                if (session.IsDesignerUser)
                {
                    Settings.Instance.AutoCollapseReportingPanes = reportingPanes.AutoCollapse;
                    Settings.Instance.ReportPaneSize = panelReportPane.RelativeSizeToParent;
                    Settings.Instance.DatabasePaneSize = panelDatabasePane.RelativeSizeToParent;
                    Settings.Instance.UtilityPaneSize = panelUtilityPane.RelativeSizeToParent;
                    Settings.Instance.ReportPaneExpanded = (panelReportPane.PanelExpandState == PanelExpandState.Expanded);
                    Settings.Instance.DatabasePaneExpanded = (panelDatabasePane.PanelExpandState == PanelExpandState.Expanded);
                    Settings.Instance.UtilityPaneExpanded = (panelUtilityPane.PanelExpandState == PanelExpandState.Expanded);
                }

                callbacks.Dispose();

                if (session.IsDesignerUser)
                {
                    DestroyDatabasePane();
                    DestroyUtilityPane();
                    DestroyPropertyPane();
                    DestroyListDesigner();
                    DestroyPreviewPane();
                }

                // The report pane goes last because DestroyReportPane disposes the container that
                // still holds the database and utility panels.
                DestroyContentPane();
                DestroyReportPane();

                Settings.Dispose();
            }
        }

        /// <summary>
        /// The setter ignores an unchanged value. Otherwise SetViewMode stores whatever mode the
        /// content pane actually adopts.
        /// </summary>
        public ViewMode Mode
        {
            get
            {
                return mode;
            }
            set
            {
                if (mode != value)
                {
                    SetViewMode(value);
                }
            }
        }

        public ReportPane.ReportPane ReportPane
        {
            get
            {
                return reportPane;
            }
        }

        public ContentPane.ContentPane ContentPane
        {
            get
            {
                return contentPane;
            }
        }

        public EngineContextID DefaultContext
        {
            get
            {
                return contentPane.DefaultContext;
            }
        }

        public EngineID DefaultEngine
        {
            get
            {
                return contentPane.DefaultEngine;
            }
        }

        public Control RepositoryExplorerPaneControl
        {
            get
            {
                return reportingPanes;
            }
        }

        public Control ListDesignerPaneControl
        {
            get
            {
                return listDesignerHolder;
            }
        }

        public Control PreviewPaneControl
        {
            get
            {
                return previewPaneHolder;
            }
        }

        public Control PropertyPaneControl
        {
            get
            {
                return propertyPaneHolder;
            }
        }

        /// <summary>
        /// Returns false when no designer exists, for example for non-designer users. The setter
        /// acts only on a real change. Setting Visible raises the designer's VisibleChanged, which
        /// loads the database pane selection. When the designer is shown, SetPanesObject then
        /// replays _lastSetObject into all panes without discarding changes.
        /// </summary>
        public bool ListDesignerVisible
        {
            get
            {
                if (listDesigner == null)
                {
                    return false;
                }
                return listDesigner.Visible;
            }
            set
            {
                if (listDesigner != null && listDesigner.Visible != value)
                {
                    listDesigner.Visible = value;

                    if (PaneVisibleChanged != null)
                    {
                        PaneVisibleChanged(this, new OVPanesPaneEventArgs(Panes.DesignerPane, value));
                    }

                    if (listDesigner.Visible)
                    {
                        SetPanesObject(_lastSetObject, false);
                    }
                }
            }
        }

        /// <summary>
        /// When shown, the pane reloads _lastSetObject and computes it at once if AutoCalculate is
        /// on. Hiding only raises PaneVisibleChanged.
        /// </summary>
        public bool PreviewPaneVisible
        {
            get
            {
                if (previewPane == null)
                {
                    return false;
                }
                return previewPane.Visible;
            }
            set
            {
                if (previewPane != null && previewPane.Visible != value)
                {
                    previewPane.Visible = value;

                    if (PaneVisibleChanged != null)
                    {
                        PaneVisibleChanged(this, new OVPanesPaneEventArgs(Panes.PreviewPane, value));
                    }

                    if (previewPane.Visible)
                    {
                        SetPreviewPaneObject(_lastSetObject);
                        if (previewPane.AutoCalculate)
                        {
                            previewPane.Calculate();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// When the pane becomes visible it is refilled from _lastSetObject, because
        /// SetPropertiesPaneObject skips hidden panes and the pane would otherwise show stale
        /// content.
        /// </summary>
        public bool PropertyPaneVisible
        {
            get
            {
                return propertyPane.Visible;
            }
            set
            {
                if (propertyPane.Visible != value)
                {
                    propertyPane.Visible = value;

                    if (PaneVisibleChanged != null)
                    {
                        PaneVisibleChanged(this, new OVPanesPaneEventArgs(Panes.PropertyPane, value));
                    }

                    if (propertyPane.Visible)
                    {
                        SetPropertiesPaneObject(_lastSetObject);
                    }
                }
            }
        }

        /// <summary>
        /// While the panes were hidden, the Set* helpers skipped them. Showing them replays the
        /// cached list into the database pane, the cached report object into the utility pane and
        /// _lastSetObject into the other panes.
        /// </summary>
        public bool ReportingPaneVisible
        {
            get
            {
                return reportingPanes.Visible;
            }
            set
            {
                if (reportingPanes.Visible != value)
                {
                    // If the reporting panes should be shown again, we have to refresh them:
                    reportingPanes.Visible = value;
                    if (reportingPanes.Visible)
                    {
                        SetDatabasePaneObject(_lastList);
                        SetUtilityPaneObject(_lastReportObject);
                        SetPanesObject(_lastSetObject, false);

                        // Activate the Utility Pane because of the Propertymap
                        ActivatePane(Panes.UtilityPane);
                    }
                }
            }
        }

        /// <summary>
        /// Raised with false by DeactivateScripting whenever a pane or panel takes activation.
        /// </summary>
        public event EventHandler<ActivateScriptingEventArgs> ActivateScripting;

        /// <summary>
        /// Raised when the list designer holder is double-clicked.
        /// </summary>
        public event EventHandler<OVPanesDockingEventArgs> Docking;

        public event EventHandler<OVPanesPaneEventArgs> PaneVisibleChanged;

        /// <summary>
        /// Raised by SetPaneTitle whenever a pane's displayed object changes. An empty title means
        /// the pane was cleared.
        /// </summary>
        public event EventHandler<OVPanesSetTitleArgs> SetTitle;

        public event EventHandler<StatusChangedEventArgs> StatusChanged;

        /// <summary>
        /// Picks the report opened at login. ShutDownStatus is true only when OnLogout ran in
        /// single-instance mode, so false with singleInstance means the previous session did not
        /// log out through OnLogout. In the normal case the catalog's startup mode is honoured
        /// directly. After an abnormal end, the configured start report is offered with a question
        /// only if it was also the last used report. Whenever no report is selected, the root is
        /// selected.
        /// </summary>
        public void LoadStartupContent(bool singleInstance)
        {
            IReportCatalog catalog = session.Connection.Connection.ReportCatalog.RealReporting;

            bool shutdownStatus = Settings.Instance.ShutDownStatus;
            if (session.IsDesignerUser)
            {
                contentPane.ScriptManager.SetSelection();
            }

            // Cleared before any early return, so if this session ends without OnLogout the next
            // start takes the abnormal-end branch.
            Settings.Instance.ShutDownStatus = false;

            // Example: singleInstance true and the previous session logged out through OnLogout,
            // so shutdownStatus is true and this branch runs. With singleInstance false the stored
            // status is irrelevant and this branch always runs.
            if (shutdownStatus || !singleInstance)
            {
                if (catalog.Settings.StartupMode == StartupMode.OpenReport)
                {
                    IReportBase report = catalog.FindReport(catalog.Settings.StartReportUName);
                    if (report != null)
                    {
                        // Override report pane selection mode.
                        forceReportPaneSelection = true;
                        // Select Report.
                        reportPane.SelectLazy(report);
                        return;
                    }
                    else
                    {
                        // A missing start report only warns, then control falls through to
                        // selecting the root.
                        Messages.Warning(Resources.Strings.Warning_StartReportNotFound);
                    }
                }
                else if (catalog.Settings.StartupMode == StartupMode.RestoreLastSessionsReport)
                {
                    // Unlike the OpenReport case, a missing last-used report falls through to the
                    // root without a warning.
                    IReportBase report = catalog.FindReport(Settings.Instance.LastUsedReport);
                    if (report != null)
                    {
                        // Override report pane selection mode.
                        forceReportPaneSelection = true;
                        // Select Report.
                        reportPane.SelectLazy(report);
                        return;
                    }
                }
            }
            else if (singleInstance)
            {
                // The start report is offered only when it was also the last used report, compared
                // case-insensitively. Otherwise nothing is opened and the last used report is
                // forgotten.
                if (catalog.Settings.StartupMode == StartupMode.OpenReport &&
                    string.Compare(Settings.Instance.LastUsedReport, catalog.Settings.StartReportUName, true) == 0)
                {
                    IReportBase report = catalog.FindReport(catalog.Settings.StartReportUName);
                    if (report != null)
                    {
                        if (Messages.Question(Resources.Strings.Question_LoadCrashedStartReport, report.LocalizedName) == Torvodex.Common.Controls.QuestionResult.Yes)
                        {
                            // Override report pane selection mode.
                            forceReportPaneSelection = true;
                            // Select Report.
                            reportPane.SelectLazy(report);
                            return;
                        }
                    }
                    else
                    {
                        Messages.Warning(Resources.Strings.Warning_StartReportNotFound);
                    }
                }
                // Reached whenever this branch did not return, including when the user answered
                // No. The report is therefore not offered again at the next start.
                Settings.Instance.LastUsedReport = "";
            }
            reportPane.SelectRoot(true);
        }

        /// <summary>
        /// For designer users both the list designer and the content pane must agree to release
        /// their content, and then every pane is cleared. Either refusal cancels the logout.
        /// Non-designer users can always log out.
        /// </summary>
        public bool CanLogout()
        {
            if (session.IsDesignerUser)
            {
                if (!CanDeselectContent(true))
                {
                    return false;
                }
                if (!SetPanesObject(null, false))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Records a regular logout so that the next single-instance start takes the normal startup
        /// branch in LoadStartupContent.
        /// </summary>
        public void OnLogout(bool singleInstance)
        {
            if (singleInstance)
            {
                Settings.Instance.ShutDownStatus = true;
            }
        }

        /// <summary>
        /// Clears activation from all panels and holders but does not call DeactivateScripting, so
        /// no ActivateScripting(false) is raised while scripting takes over.
        /// </summary>
        public void SetScriptingActive()
        {
            // Deactivate any active pane/control.
            DeactivateCollapsiblePanels(null);
            DeactivatePanes(null);
        }

        /// <summary>
        /// AutoSave is set to the opposite of bAsk for the duration of the save and then restored.
        /// Example: bAsk false makes AutoSave true, so SaveList runs with AutoSave on, and
        /// afterwards the user's own AutoSave setting is back in place. Nothing happens when no
        /// designer exists or it holds no list.
        /// </summary>
        public void SaveList(bool bAsk)
        {
            if (listDesigner != null && listDesigner.List != null)
            {
                bool prevAutoSave = listDesigner.AutoSave;
                listDesigner.AutoSave = !bAsk;
                listDesigner.SaveList();
                listDesigner.AutoSave = prevAutoSave;
            }
        }

        public void StatusChange(string Text, long Status)
        {
            if (StatusChanged != null)
            {
                StatusChanged(this, new StatusChangedEventArgs(Text, Status));
            }
        }
        #endregion

        #region Internal properties
        internal OVSession Session
        {
            get { return session; }
        }

        internal IApplicationMessages Messages
        {
            get { return session.Application.Context.Messages; }
        }

        internal OnVisionDatabasePane DatabasePane
        {
            get
            {
                return databasePane;
            }
        }

        internal UtilityPane UtilityPane
        {
            get
            {
                return utilityPane;
            }
        }

        internal bool ForceReportPaneSelection
        {
            get { return forceReportPaneSelection; }
            set { forceReportPaneSelection = value; }
        }
        #endregion

        #region Private methods
        /// <summary>
        /// The container starts with auto-collapse on, although CreatePanes later overrides it from
        /// Settings for designers. When every panel is collapsed, the container expands the top
        /// one. Only the report panel starts expanded, and it is added first so it sits at the top.
        /// </summary>
        private void CreateReportPane()
        {
            reportingPanes = new CollapsiblePanelContainer();
            reportingPanes.AutoCollapse = true;
            reportingPanes.ActionOnAllCollapsed = CollapsiblePanelContainer.ActionOnAllCollapsedType.ExpandTop;
            reportingPanes.AutoSize = true;
            reportingPanes.Dock = DockStyle.Fill;
            reportingPanes.PanelSpacing = 4;
            reportingPanes.MaximizePanelsOnExpand = false;
            reportingPanes.ResizeProportionalToCurrentSize = true;
            reportingPanes.UseTotalClientAreaToDisplayPanels = true;

            reportPane = new ReportPane.ReportPane(this);
            reportPane.ActiveObjectChanged += OnReportPaneActiveObjectChanged;
            // Register Report Pane events.
            reportPane.ShowProperties += ReportPane_ShowProperties;
            reportPane.ShowSettings += ReportPane_ShowSettings;
            // Only designer users see the report pane toolbar.
            reportPane.ShowToolbar = session.IsDesignerUser;

            panelReportPane = CreateCollapsiblePanel(Resources.Strings.Panels_ReportPane, Images.Folder);
            panelReportPane.PanelExpandState = PanelExpandState.Expanded;

            reportPane.AddToParent(panelReportPane);

            reportingPanes.Controls.Add(panelReportPane);

            reportPane.SelectionChanging += new EventHandler<PaneCancelEventArgs<ReportPaneCommands>>(ReportPane_SelectionChanging);
            reportPane.SelectionChanged += new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_SelectionChanged);
            reportPane.NodeDoubleClicked += new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_NodeDoubleClicked);
            reportPane.NodeRefreshed += new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_NodeRefreshed);
            reportPane.NodeEdited += new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_NodeEdited);
            reportPane.OpenActiveObject += new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_OpenActiveObject);
            reportPane.GotFocus += new EventHandler<EventArgs>(ReportPane_GotFocus);
        }

        /// <summary>
        /// Removing a freshly created delegate works because delegate equality compares the target
        /// and method, so it matches the delegate added in CreateReportPane. The PanelActivated
        /// handler is removed here because CreateCollapsiblePanel attached it. Disposing the
        /// container also disposes its child panels.
        /// </summary>
        private void DestroyReportPane()
        {
            panelReportPane.PanelActivated -= CollapsiblePane_PanelActivated;

            reportPane.SelectionChanging -= new EventHandler<PaneCancelEventArgs<ReportPaneCommands>>(ReportPane_SelectionChanging);
            reportPane.SelectionChanged -= new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_SelectionChanged);
            reportPane.NodeRefreshed -= new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_NodeRefreshed);
            reportPane.NodeEdited -= new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_NodeEdited);
            reportPane.NodeDoubleClicked -= new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_NodeDoubleClicked);
            reportPane.OpenActiveObject -= new EventHandler<PaneEventArgs<ReportPaneCommands>>(ReportPane_OpenActiveObject);
            reportPane.GotFocus -= new EventHandler<EventArgs>(ReportPane_GotFocus);

            reportPane = null;
            panelReportPane = null;

            reportingPanes.Dispose();
            reportingPanes = null;
        }

        /// <summary>
        /// The database and utility panes share the ReportingPane_* handlers. Those handlers tell
        /// the panes apart by their sender.
        /// </summary>
        private void CreateDatabasePane()
        {
            databasePane = new OnVisionDatabasePane(session.Connection.Connection);
            panelDatabasePane = CreateCollapsiblePanel(Resources.Strings.Panels_DatabasePane, Images.Database);

            panelDatabasePane.Controls.Add(databasePane);

            databasePane.Dock = DockStyle.Fill;

            reportingPanes.Controls.Add(panelDatabasePane);

            databasePane.NodeDeleting += new EventHandler<PaneCancelEventArgs>(ReportingPane_NodeDeleting);
            databasePane.NodeDeleted += new EventHandler<PaneNodeDeletedEventArgs>(ReportingPane_NodeDeleted);
            databasePane.Command += new EventHandler<PaneCommandEventArgs>(ReportingPane_Command);
            // Forwards straight to the utility pane, which CreatePanes always creates together
            // with this pane.
            databasePane.RefreshGlobalVariables += new EventHandler(DatabasePane_RefreshGlobalVariables);
            databasePane.SelectionChanging += new EventHandler<PaneSelectionChangingEventArgs>(ReportingPane_SelectionChanging);
            databasePane.SelectionChanged += new EventHandler<PaneEventArgs>(ReportingPane_SelectionChanged);
            databasePane.SettingsEditorNeeded += new EventHandler<EditSettingsEventArgs>(DatabasePane_SettingsEditorNeeded);
        }

        private void DestroyDatabasePane()
        {
            databasePane.NodeDeleting -= new EventHandler<PaneCancelEventArgs>(ReportingPane_NodeDeleting);
            databasePane.NodeDeleted -= new EventHandler<PaneNodeDeletedEventArgs>(ReportingPane_NodeDeleted);
            databasePane.Command -= new EventHandler<PaneCommandEventArgs>(ReportingPane_Command);
            databasePane.RefreshGlobalVariables -= new EventHandler(DatabasePane_RefreshGlobalVariables);
            databasePane.SelectionChanging -= new EventHandler<PaneSelectionChangingEventArgs>(ReportingPane_SelectionChanging);
            databasePane.SelectionChanged -= new EventHandler<PaneEventArgs>(ReportingPane_SelectionChanged);
            databasePane.SettingsEditorNeeded -= new EventHandler<EditSettingsEventArgs>(DatabasePane_SettingsEditorNeeded);

            panelDatabasePane.PanelActivated -= CollapsiblePane_PanelActivated;

            databasePane = null;
            panelDatabasePane = null;
        }

        /// <summary>
        /// Needs DefaultEngine, which comes from the content pane, so CreateContentPane must run
        /// first.
        /// </summary>
        private void CreateUtilityPane()
        {
            utilityPane = new UtilityPane(session.Connection.Connection, DefaultEngine);
            panelUtilityPane = CreateCollapsiblePanel(Resources.Strings.Panels_UtilityPane, Images.UtilityPlugin);

            panelUtilityPane.Controls.Add(utilityPane);

            utilityPane.Dock = DockStyle.Fill;

            reportingPanes.Controls.Add(panelUtilityPane);

            utilityPane.NodeDeleting += new EventHandler<PaneCancelEventArgs>(ReportingPane_NodeDeleting);
            utilityPane.NodeDeleted += new EventHandler<PaneNodeDeletedEventArgs>(ReportingPane_NodeDeleted);
            utilityPane.Command += new EventHandler<PaneCommandEventArgs>(ReportingPane_Command);
            utilityPane.SelectionChanging += new EventHandler<PaneSelectionChangingEventArgs>(ReportingPane_SelectionChanging);
            utilityPane.SelectionChanged += new EventHandler<PaneEventArgs>(ReportingPane_SelectionChanged);
            utilityPane.AskForSaveReport += ReportingPaneAskForSaveReport;
        }

        private void DestroyUtilityPane()
        {
            utilityPane.NodeDeleting -= new EventHandler<PaneCancelEventArgs>(ReportingPane_NodeDeleting);
            utilityPane.NodeDeleted -= new EventHandler<PaneNodeDeletedEventArgs>(ReportingPane_NodeDeleted);
            utilityPane.Command -= new EventHandler<PaneCommandEventArgs>(ReportingPane_Command);
            utilityPane.SelectionChanging -= new EventHandler<PaneSelectionChangingEventArgs>(ReportingPane_SelectionChanging);
            utilityPane.SelectionChanged -= new EventHandler<PaneEventArgs>(ReportingPane_SelectionChanged);

            panelUtilityPane.PanelActivated -= CollapsiblePane_PanelActivated;
            utilityPane.AskForSaveReport -= ReportingPaneAskForSaveReport;

            utilityPane = null;
            panelUtilityPane = null;
        }

        private void CreatePropertyPane()
        {
            propertyPane = new PropertiesPane(session.Connection.Connection);
            // Edits made in the property pane flow to OnPropertyChanged, which marks content dirty
            // and refreshes the report pane texts.
            propertyPane.PropertyChanged += new EventHandler<Torvodex.Reporting.ObjectProperties.Common.PropertyChangedEventArgs>(OnPropertyChanged);

            propertyPaneHolder = new ControlHolder(propertyPane, Resources.Strings.Panels_PropertiesPane);

            propertyPaneHolder.Activated += new EventHandler<EventArgs>(ControlHolder_Activated);
            propertyPaneHolder.Closing += new EventHandler<EventArgs>(PropertyPaneHolder_Closing);
        }

        /// <summary>
        /// The content pane is told about the edit only when the report pane selection is still the
        /// item it shows, so an edit does not mark an unrelated open report dirty. The report pane
        /// texts are refreshed in every case, because an edited property such as a name can change
        /// a node caption.
        /// </summary>
        private void OnPropertyChanged(object sender, Torvodex.Reporting.ObjectProperties.Common.PropertyChangedEventArgs e)
        {
            // Check to see if it is still selected
            if (contentPane.IsSelected(reportPane.RawSelection))
            {
                // Notify content pane to mark report dirty.
                contentPane.OnSelectionEdited(e.Property, e.Value);
            }
            // Update values.
            reportPane.RefreshSelectionTexts();
        }

        /// <summary>
        /// Keeps the property pane in step with the report pane's active object. The designer check
        /// matters because only designers have a property pane.
        /// </summary>
        private void OnReportPaneActiveObjectChanged(object sender, EventArgs e)
        {
            if (session.IsDesignerUser)
            {
                propertyPane.RefreshView();
            }
        }

        /// <summary>
        /// The pane field is cleared before the holder that wraps it is disposed.
        /// </summary>
        private void DestroyPropertyPane()
        {
            propertyPaneHolder.Activated -= new EventHandler<EventArgs>(ControlHolder_Activated);
            propertyPaneHolder.Closing -= new EventHandler<EventArgs>(PropertyPaneHolder_Closing);

            propertyPane = null;

            propertyPaneHolder.Dispose();
            propertyPaneHolder = null;
        }

        /// <summary>
        /// The spreadsheet's selection and save events tie the open report to the designer panes.
        /// </summary>
        private void CreateContentPane()
        {
            contentPane = new ContentPane.ContentPane(this);
            contentPane.Spreadsheet.ReportObjectSelectionChanged += new EventHandler<ReportObjectSelectionEventArgs>(ContentPane_ReportObjectSelectionChanged);
            contentPane.Spreadsheet.SavingReport += new EventHandler<EventArgs>(ContentPane_SavingReport);
        }

        private void DestroyContentPane()
        {
            contentPane.Spreadsheet.ReportObjectSelectionChanged -= new EventHandler<ReportObjectSelectionEventArgs>(ContentPane_ReportObjectSelectionChanged);
            contentPane.Spreadsheet.SavingReport -= new EventHandler<EventArgs>(ContentPane_SavingReport);

            contentPane.Dispose();
            contentPane = null;
        }

        /// <summary>
        /// The holder's double-click raises Docking. The designer's own events keep the preview and
        /// spreadsheet in step with the list being edited.
        /// </summary>
        private void CreateListDesigner()
        {
            listDesigner = new ListDesignerContainer(session.Connection.Connection);

            listDesignerHolder = new ControlHolder(listDesigner, Resources.Strings.Panels_ListDesigner);

            listDesignerHolder.Activated += new EventHandler<EventArgs>(ControlHolder_Activated);
            listDesignerHolder.Closing += new EventHandler<EventArgs>(ListDesignerHolder_Closing);
            listDesignerHolder.ControlDoubleClick += ListDesignerHolder_ControlDoubleClick;

            listDesigner.ListChanged += new Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler(ListDesigner_ListChanged);
            listDesigner.ListSaved += new Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler(ListDesigner_ListSaved);
            listDesigner.VisibleChanged += new EventHandler(ListDesigner_VisibleChanged);
            listDesigner.PreviewList += new Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler(ListDesigner_PreviewList);
            listDesigner.NeedCustomData += new Torvodex.Reporting.Controls.DesignerCommon.CustomDataEventHandler(ListDesigner_NeedCustomData);
        }

        private void DestroyListDesigner()
        {
            listDesignerHolder.Activated -= new EventHandler<EventArgs>(ControlHolder_Activated);
            listDesignerHolder.Closing -= new EventHandler<EventArgs>(ListDesignerHolder_Closing);
            listDesignerHolder.ControlDoubleClick -= ListDesignerHolder_ControlDoubleClick;

            listDesigner.ListChanged -= new Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler(ListDesigner_ListChanged);
            listDesigner.ListSaved -= new Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler(ListDesigner_ListSaved);
            listDesigner.VisibleChanged -= new EventHandler(ListDesigner_VisibleChanged);
            listDesigner.PreviewList -= new Torvodex.Reporting.Controls.DesignerCommon.ListEventHandler(ListDesigner_PreviewList);
            listDesigner.NeedCustomData -= new Torvodex.Reporting.Controls.DesignerCommon.CustomDataEventHandler(ListDesigner_NeedCustomData);

            listDesigner = null;

            listDesignerHolder.Dispose();
            listDesignerHolder = null;
        }

        /// <summary>
        /// Recalculable is turned on and the column view state is set to TypesOfView.None. The pane
        /// is wrapped in a holder like the other docked panes.
        /// </summary>
        private void CreatePreviewPane()
        {
            previewPane = new Torvodex.Reporting.Controls.ElementPreview(session.Application.Context);
            previewPane.ApplicationConnection = session.Connection.Connection;
            previewPane.Recalculable = true;
            // Use a separate column setting registry entry
            previewPane.ActivateColumnsRegistrySettings("PreviewPane");
            previewPane.AllowColumnsState(Torvodex.Reporting.Controls.MemberBrowserBase.TypesOfView.None);

            previewPaneHolder = new ControlHolder(previewPane, Resources.Strings.Panels_PreviewPane);

            previewPaneHolder.Activated += new EventHandler<EventArgs>(ControlHolder_Activated);
            previewPaneHolder.Closing += new EventHandler<EventArgs>(PreviewPaneHolder_Closing);
        }

        private void DestroyPreviewPane()
        {
            previewPaneHolder.Activated -= new EventHandler<EventArgs>(ControlHolder_Activated);
            previewPaneHolder.Closing -= new EventHandler<EventArgs>(PreviewPaneHolder_Closing);

            previewPane = null;

            previewPaneHolder.Dispose();
            previewPaneHolder = null;
        }

        /// <summary>
        /// Every panel is created collapsed and resizable, with different title colours for the
        /// collapsed and expanded states. Each panel subscribes to PanelActivated here, which is
        /// why every destroy method unsubscribes it. The expand and collapse image indices are
        /// passed through unchanged.
        /// </summary>
        private CollapsiblePanel CreateCollapsiblePanel(string title, Images icon)
        {
            CollapsiblePanel newPanel = new CollapsiblePanel();
            newPanel.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
            newPanel.BorderColor = SystemColors.ControlDark;
            newPanel.BorderStyle = BorderStyle.FixedSingle;
            newPanel.PanelType = PanelType.Primary;
            newPanel.PanelCheckState = PanelCheckState.Checked;
            newPanel.PanelExpandState = PanelExpandState.Collapsed;
            newPanel.Resizable = true;
            newPanel.TitleCollapsedBackgroundEndColour = SystemColors.Control;
            newPanel.TitleCollapsedBackgroundStartColour = SystemColors.Control;
            newPanel.TitleCollapsedTextColour = Color.Black;
            newPanel.TitleExpandedBackgroundEndColour = SystemColors.ActiveCaption;
            newPanel.TitleExpandedBackgroundStartColour = SystemColors.ActiveCaption;
            newPanel.TitleExpandedTextColour = Color.White;
            newPanel.TitleFont = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            newPanel.MinimalPanelHeight = 80;
            newPanel.ShowCheckBox = false;
            newPanel.UseExpandCollapseHeader = false;
            newPanel.ImagesExpandCollapse = new int[] { 325, 290, 324, 289 };

            newPanel.TitleText = title;
            newPanel.TitleImageList = Torvodex.Reporting.Controls.ImageManager.Singleton.ImageList;
            newPanel.TitleImageIndex = (int)icon;
            newPanel.PanelActivated += CollapsiblePane_PanelActivated;

            return newPanel;
        }

        /// <summary>
        /// Starts by clearing activation everywhere, including scripting, so at most one pane is
        /// active afterwards. A collapsible panel becomes active only if it is expanded, and a
        /// holder only if it exists. Example: ActivatePane(UtilityPane) with the utility panel
        /// collapsed leaves nothing active.
        /// </summary>
        private void ActivatePane(OVPanes.Panes pane)
        {
            // Deactivate all panes/controls.
            DeactivateAllControls();

            switch (pane)
            {
                case Panes.ReportingPane:
                case Panes.ReportCatalog:
                    if (panelReportPane != null && panelReportPane.PanelExpandState == PanelExpandState.Expanded)
                    {
                        panelReportPane.Active = true;
                    }
                    break;
                case Panes.DatabasePane:
                    if (panelDatabasePane != null && panelDatabasePane.PanelExpandState == PanelExpandState.Expanded)
                    {
                        panelDatabasePane.Active = true;
                    }
                    break;
                case Panes.UtilityPane:
                    if (panelUtilityPane != null && panelUtilityPane.PanelExpandState == PanelExpandState.Expanded)
                    {
                        panelUtilityPane.Active = true;
                    }
                    break;
                case Panes.PropertyPane:
                    if (propertyPaneHolder != null)
                    {
                        propertyPaneHolder.Active = true;
                    }
                    break;
                case Panes.DesignerPane:
                    if (listDesignerHolder != null)
                    {
                        listDesignerHolder.Active = true;
                    }
                    break;
                case Panes.PreviewPane:
                    if (previewPaneHolder != null)
                    {
                        previewPaneHolder.Active = true;
                    }
                    break;
            }
        }

        /// <summary>
        /// Used before a programmatic activation, so that panels, holders and scripting all lose
        /// activation together.
        /// </summary>
        private void DeactivateAllControls()
        {
            DeactivateCollapsiblePanels(null);
            DeactivatePanes(null);
            DeactivateScripting();
        }

        /// <summary>
        /// Passing the panel that is becoming active keeps it from being switched off again, and
        /// null deactivates all three. The null checks cover non-designer sessions, where only the
        /// report panel exists.
        /// </summary>
        private void DeactivateCollapsiblePanels(object sender)
        {
            if (sender != panelDatabasePane && panelDatabasePane != null)
            {
                panelDatabasePane.Active = false;
            }
            if (sender != panelReportPane && panelReportPane != null)
            {
                panelReportPane.Active = false;
            }
            if (sender != panelUtilityPane && panelUtilityPane != null)
            {
                panelUtilityPane.Active = false;
            }
        }

        /// <summary>
        /// Same pattern for the holders: the sender is skipped, and null deactivates every holder
        /// that exists.
        /// </summary>
        private void DeactivatePanes(object sender)
        {
            if (sender != propertyPaneHolder && propertyPaneHolder != null)
            {
                propertyPaneHolder.Active = false;
            }
            if (sender != previewPaneHolder && previewPaneHolder != null)
            {
                previewPaneHolder.Active = false;
            }
            if (sender != listDesignerHolder && listDesignerHolder != null)
            {
                listDesignerHolder.Active = false;
            }
        }

        private void DeactivateScripting()
        {
            if (ActivateScripting != null)
            {
                ActivateScripting(this, new ActivateScriptingEventArgs(false));
            }
        }

        /// <summary>
        /// A refreshed node is handled like a new selection, so the content and designer panes
        /// reload the refreshed object.
        /// </summary>
        private void ReportPane_NodeRefreshed(object sender, PaneEventArgs<ReportPaneCommands> args)
        {
            ReportPane_SelectionChanged(sender, args);
        }

        /// <summary>
        /// When the edited node is what the content pane shows, the content selection is refreshed
        /// first. The property pane then reloads _lastSetObject to pick up the new values.
        /// </summary>
        private void ReportPane_NodeEdited(object sender, PaneEventArgs<ReportPaneCommands> args)
        {
            if (contentPane.IsSelected(args.PaneObject.InnerObject<Object>()))
            {
                contentPane.UpdateSelection();
            }

            SetPropertiesPaneObject(_lastSetObject);
        }

        /// <summary>
        /// In single-click mode a selection change opens the item immediately, so the current
        /// content and designer list must be releasable first. Otherwise the change is cancelled.
        /// In double-click mode selecting a node opens nothing, so no check is made.
        /// </summary>
        private void ReportPane_SelectionChanging(object sender, PaneCancelEventArgs<ReportPaneCommands> args)
        {
            if (IsReportCatalogInSingleClickMode)
            {
                args.Cancel = !CanDeselectContent(false);
            }
        }

        private void ReportPane_NodeDoubleClicked(object sender, PaneEventArgs<ReportPaneCommands> args)
        {
            OpenLastSelectionInContentPane(args.PaneObject.Type, args.PaneObject.InnerObject<Object>());
        }

        private void ReportPane_SelectionChanged(object sender, PaneEventArgs<ReportPaneCommands> args)
        {
            HandleReportPaneSelection(args.PaneObject.Type, args.PaneObject.InnerObject<Object>());
        }

        /// <summary>
        /// When focus returns to the report pane, the property pane is pointed back at its
        /// selection if another pane had replaced _lastSetObject. Example: select report R, click a
        /// list in the database pane, then refocus the tree. R differs by reference from the list,
        /// so the properties show R again.
        /// </summary>
        private void ReportPane_GotFocus(object sender, EventArgs e)
        {
            object focused = reportPane.RawSelection;
            if (focused != null && !Object.ReferenceEquals(_lastSetObject, focused))
            {
                _lastSetObject = focused;
                if (session.IsDesignerUser && PropertyPaneVisible)
                {
                    SetPropertiesPaneObject(_lastSetObject);
                }
            }
        }

        /// <summary>
        /// Shows the property pane, whose setter loads _lastSetObject, and moves focus to its
        /// holder.
        /// </summary>
        private void ReportPane_ShowProperties(object sender, PaneEventArgs<ReportPaneCommands> args)
        {
            PropertyPaneVisible = true;
            propertyPaneHolder.Focus();
        }

        private void ReportPane_OpenActiveObject(object sender, PaneEventArgs<ReportPaneCommands> args)
        {
            OpenLastSelectionInContentPane(args.PaneObject.Type, args.PaneObject.InnerObject<Object>());
        }

        private void ReportPane_ShowSettings(object sender, PaneEventArgs<ReportPaneCommands> e)
        {
            EditSettings( typeof( Torvodex.onVision.Forms.Settings.ReportPaneControl ) );
        }

        /// <summary>
        /// True when the one-shot override is set or the catalog's report pane selection mode is
        /// SingleClick.
        /// </summary>
        private bool IsReportCatalogInSingleClickMode
        {
            get
            {
                return forceReportPaneSelection || Session.Connection.Connection.ReportCatalog.RealReporting.Settings.ReportPaneSelectionMode == ContentOpenMode.SingleClick;
            }
        }

        /// <summary>
        /// Double-click and open-command path. Nothing opens when no selection has been recorded,
        /// or when releasing the current list or content is refused, because CanDeselectContent can
        /// prompt and return false.
        /// </summary>
        private void OpenLastSelectionInContentPane(ReportPaneObjectType type, object selection)
        {
            if (_lastSetObject == null || !CanDeselectContent(false))
            {
                return;
            }

            SetContentPaneSelection(type, selection);
        }

        /// <summary>
        /// The selection is recorded first, so later property refreshes and opens use it. The
        /// finally block clears the one-shot flag even if opening throws. Designer users then get
        /// an empty list designer and preview, the database and utility selections cleared, and the
        /// property pane showing the new selection. Example: selecting a folder clears the designer
        /// and shows the folder in the property pane.
        /// </summary>
        private void HandleReportPaneSelection(ReportPaneObjectType type, object selection)
        {
            _lastSetObject = selection;

            try
            {
                // Check if ReportPane object selection mode is set to Single Click.
                if (IsReportCatalogInSingleClickMode)
                {
                    SetContentPaneSelection(type, selection);
                }
            }
            finally
            {
                forceReportPaneSelection = false;
            }

            if (session.IsDesignerUser)
            {
                SetPanesObject(null, false);

                if (ReportingPaneVisible)
                {
                    SetDatabasePaneObject(null);
                    SetUtilityPaneObject(null);
                }
                if (PropertyPaneVisible)
                {
                    SetPropertiesPaneObject(_lastSetObject);
                }
            }

            // reset overall selection
            _lastReportObject = null;
            _lastList = null;
        }

        private void DatabasePane_RefreshGlobalVariables(object sender, EventArgs e)
        {
            utilityPane.DoRefreshGlobalVariables();
        }

        private void DatabasePane_SettingsEditorNeeded(object sender, EditSettingsEventArgs e)
        {
            // Show Collapsible Panel with translated title.
            EditSettings( e.ControlType );
        }

        /// <summary>
        /// Runs before a report save and writes any list being designed without asking, because
        /// SaveList(false) saves with AutoSave on.
        /// </summary>
        private void ContentPane_SavingReport(object sender, EventArgs e)
        {
            if (session.IsDesignerUser)
            {
                SaveList(false);
            }
        }


        /// <summary>
        /// A report object selected in the spreadsheet puts its list into the designer, properties
        /// and preview. It also syncs the database and utility panes and caches the list and object
        /// for ReportingPaneVisible. A null object means the spreadsheet wants to deselect. If
        /// DelectList cannot release the list, that deselection is cancelled.
        /// </summary>
        private void ContentPane_ReportObjectSelectionChanged(object sender, ReportObjectSelectionEventArgs e)
        {
            if (session.IsDesignerUser)
            {
                if (e.ReportObject != null)
                {
                    SetPanesObject(e.ReportObject.List, false);

                    if (ReportingPaneVisible)
                    {
                        SetDatabasePaneObject(e.ReportObject.List);
                        SetUtilityPaneObject(e.ReportObject);

                        // Activate the Utility Pane because of the Propertymap
                        ActivatePane(Panes.UtilityPane);
                    }

                    _lastSetObject = e.ReportObject.List;
                    _lastReportObject = e.ReportObject;
                    _lastList = e.ReportObject.List;
                }
                else
                {
                    e.Cancel = !DelectList();
                }
            }
        }

        /// <summary>
        /// Dispatches the report pane selection to the typed SetSelection overload. Opening a book
        /// also reapplies the current mode, so the mode stored in mode matches what the content
        /// pane adopts for the book. For the three scheduled-task node types the selection is the
        /// catalog, and its task collection is passed with the node type.
        /// </summary>
        private void SetContentPaneSelection(ReportPaneObjectType type, object selection)
        {
            switch (type)
            {
                case ReportPaneObjectType.Catalog:
                    contentPane.SetSelection(selection as IReportCatalog);
                    break;
                case ReportPaneObjectType.Folder:
                    contentPane.SetSelection(selection as IFolder);
                    break;
                case ReportPaneObjectType.Report:
                    contentPane.SetSelection(selection as IReportBase);
                    break;
                case ReportPaneObjectType.BookFolder:
                    contentPane.SetSelection(selection as IBookFolder);
                    break;
                case ReportPaneObjectType.Book:
                    contentPane.SetSelection(selection as IBook);
                    SetViewMode(mode);
                    break;
                case ReportPaneObjectType.ScheduledTasks:
                case ReportPaneObjectType.MineScheduledTasks:
                case ReportPaneObjectType.AllScheduledTasks:
                    contentPane.SetSelection((selection as IReportCatalog).ScheduledTasks, type);
                    break;
                case ReportPaneObjectType.ScheduledTask:
                    contentPane.SetSelection(selection as IScheduledTask);
                    break;
            }
        }

        /// <summary>
        /// Handles Design, Properties and Preview requests from the database and utility panes. Any
        /// exception is swallowed, so a failing command leaves the panes as they are and does not
        /// reach the pane that raised it.
        /// </summary>
        private void ReportingPane_Command(object sender, PaneCommandEventArgs e)
        {
            try
            {
                switch (e.Command)
                {
                    // Client, relational and datalink lists open their own modal designers, tested
                    // in that order, so the first matching flag decides. Other lists go to the
                    // docked designer. Example: an OLAP list while the designer is hidden skips
                    // every modal case and shows the designer, which counts as success. Focus then
                    // moves to the designer and the preview reloads the list.
                    case PaneCommand.Design:
                        {
                            bool bSuccess = false;
                            IList thisList = e.CurrentObject as IList;
                            bool bSelectDesignerPane = false;
                            if (thisList != null)
                            {
                                if ((thisList.Type & ObjectModelType.ClientList) == ObjectModelType.ClientList)
                                {
                                    EditClientList(thisList);
                                    bSuccess = true;
                                }
                                else if ((thisList.Type & ObjectModelType.RelationalList) == ObjectModelType.RelationalList)
                                {
                                    EditRelationalList(thisList);
                                    bSuccess = true;
                                }
                                else if ((thisList.Type & ObjectModelType.DatalinkList) == ObjectModelType.DatalinkList)
                                {
                                    EditDatalinkList(thisList);
                                    bSuccess = true;
                                }
                                else
                                {
                                    bSelectDesignerPane = true;
                                }
                            }
                            if (!bSuccess && !listDesigner.Visible)
                            {
                                ListDesignerVisible = true;
                                bSuccess = true;
                            }
                            if (bSelectDesignerPane)
                            {
                                listDesigner.Focus();
                                ActivatePane(Panes.DesignerPane);
                            }
                            // Refresh Preview Pane.
                            if (bSuccess)
                            {
                                if (previewPane.Visible)
                                {
                                    SetPreviewPaneObject(e.CurrentObject);

                                    if (previewPane.AutoCalculate)
                                    {
                                        previewPane.Calculate();
                                    }
                                }
                            }
                        }
                        break;
                    case PaneCommand.Properties:
                        {
                            // When the pane is hidden, its setter first loads _lastSetObject. The
                            // explicit set then replaces that with the object the command was
                            // raised for.
                            if (propertyPane.Visible)
                            {
                                propertyPane.Focus();
                            }
                            else
                            {
                                PropertyPaneVisible = true;
                                SetPropertiesPaneObject(e.CurrentObject);
                                propertyPane.Focus();
                            }
                        }
                        break;
                    case PaneCommand.Preview:
                        {
                            // An already visible preview is only activated and focused. Otherwise
                            // Preview shows it, loads the object and calculates.
                            if (previewPane.Visible)
                            {
                                previewPaneHolder.Active = true;
                                previewPane.Focus();
                            }
                            else
                            {
                                Preview(e.CurrentObject);
                            }
                        }
                        break;
                }
            }
            catch (Exception)
            {
                //ignore
            }
        }

        /// <summary>
        /// Only an open report can reference the deleted item. A deleted list hands the spreadsheet
        /// its XML definition and type, and a deleted string hierarchy only its ID.
        /// </summary>
        private void ReportingPane_NodeDeleted(object sender, PaneNodeDeletedEventArgs e)
        {
            // Update the spreadsheet if necessary
            if (contentPane.Spreadsheet.CurrentReport != null)
            {
                if (e.PaneObjectType == PaneObjectType.List)
                {
                    contentPane.Spreadsheet.OnGlobalListDeleted(e.ID, (e.DeletedNodeInfo as DeletedListInfo).XmlDefinition, (e.DeletedNodeInfo as DeletedListInfo).Type);
                }
                else if (e.PaneObjectType == PaneObjectType.StringHierarchy)
                {
                    contentPane.Spreadsheet.OnStringHierarchyDeleted(e.ID);
                }
            }
        }

        /// <summary>
        /// Checks whether a global list may be deleted. For any application type other than
        /// SingleOlapConnection, or for a non-list object, it returns without checks and the
        /// deletion proceeds. Deletion is blocked when the list backs a point of view or when the
        /// open spreadsheet objects. Otherwise every report that uses the list is found and the
        /// user confirms. Any exception cancels the deletion.
        /// </summary>
        private void ReportingPane_NodeDeleting(object sender, PaneCancelEventArgs e)
        {
            if (session.Application.Context.ApplicationInfo.Type != ApplicationType.SingleOlapConnection)
            {
                return;
            }

            IGlobalList SelectedList = e.CurrentObject as IGlobalList;
            if (SelectedList != null)
            {
                try
                {
                    // Check POVs
                    foreach (IFolder povFolder in session.Connection.Connection.ReportCatalog.RealReporting.Folders)
                    {
                        if (povFolder.Type == FolderType.POVFolder)
                        {
                            foreach (IPointOfView pov in povFolder.PointOfViews)
                            {
                                IGlobalList povList = pov.List;
                                if (povList != null && povList.ID == SelectedList.ID)
                                {
                                    // Message
                                    session.Application.Context.Messages.Information(Resources.Strings.Error_DeleteList_InPOV, povList.UniqueName);
                                    // Cancel deletion.
                                    e.Cancel = true;
                                    return;
                                }
                            }
                        }
                    }

                    // Check open spreadsheet
                    if (contentPane.Spreadsheet.CurrentReport != null && !contentPane.Spreadsheet.OnGlobalListDeleting(SelectedList))
                    {
                        e.Cancel = true;
                    }
                    else
                    {
                        // Report objects are grouped per report ID, and the report itself is kept
                        // in a second map so the message can print its path once. Each report is
                        // searched in the context of the default engine's actual page in its own
                        // catalog.
                        Dictionary<Guid, List<IReportObject>> reportObjectUsages = new Dictionary<Guid, List<IReportObject>>();
                        Dictionary<Guid, IReportBase> reports = new Dictionary<Guid, IReportBase>();

                        IEngine engine = session.Connection.Connection.ReportCatalog.RealReporting.Engines[this.DefaultEngine];

                        // search in all reports
                        foreach (IReportBase report in session.Connection.Connection.ReportCatalog.RealReporting.AllReports)
                        {
                            EngineContextID context = new EngineContextID(this.DefaultEngine, report.Parent.Catalog.Engines[this.DefaultEngine].ActualPage);

                            // look for report objects with matching list
                            foreach (IReportObject reportObject in report.FindContext(context).ReportObjects)
                            {
                                if (reportObject.List != null && reportObject.List.ID == SelectedList.ID)
                                {
                                    if (!reportObjectUsages.ContainsKey(report.ID))
                                    {
                                        reportObjectUsages.Add(report.ID, new List<IReportObject>());
                                        reports.Add(report.ID, report);
                                    }
                                    reportObjectUsages[report.ID].Add(reportObject);
                                }
                            }
                        }

                        // The question reports the number of affected reports, not objects. The
                        // detail text holds per report its path block, then one line per object
                        // made of a tab, the object's context type, ": " and the object name, then
                        // an empty line.
                        if (reportObjectUsages.Count > 0)
                        {
                            // build message
                            StringBuilder message = new StringBuilder();

                            foreach (KeyValuePair<Guid, List<IReportObject>> item in reportObjectUsages)
                            {
                                message.Append(GetReportPath(reports[item.Key]));
                                foreach (IReportObject reportObject in item.Value)
                                {
                                    message.Append("\t");
                                    message.Append(reportObject.ContextObject.Type);
                                    message.AppendFormat(": {0}\n", reportObject.Name);
                                }
                                message.Append("\n");
                            }

                            if (Messages.Question(String.Format(Resources.Strings.Question_ListUsedOnReport, SelectedList.UniqueName, reportObjectUsages.Count), message.ToString()) != Torvodex.Common.Controls.QuestionResult.Yes)
                            {
                                e.Cancel = true;
                                return;
                            }
                        }
                        else
                        {
                            if (Messages.Question(String.Format(Resources.Strings.Question_DeleteList, SelectedList.UniqueName)) != Torvodex.Common.Controls.QuestionResult.Yes)
                            {
                                e.Cancel = true;
                                return;
                            }
                        }

                        // The list is about to disappear, so the panes are cleared with
                        // discardChanges true. If the designer still refuses, the deletion is
                        // cancelled.
                        if (!SetPanesObject(null, true))
                        {
                            e.Cancel = true;
                        }
                    }
                }
                catch (Exception)
                {
                    e.Cancel = true;
                }
            }
        }

        /// <summary>
        /// Lets the utility pane ask the content pane to save a report. The answer comes back in
        /// e.ReportSaved.
        /// </summary>
        private void ReportingPaneAskForSaveReport(object sender, PaneAskForSaveReportEventArgs e)
        {
            if (this.ContentPane != null)
            {
                e.ReportSaved = this.ContentPane.CheckForSaving(e.Report);
            }
        }

        /// <summary>
        /// Ignored while code is selecting nodes itself. For a report object, the spreadsheet
        /// selects its local list and the panes get the object's list, with _deselectOld false so
        /// DelectList keeps the database and utility selections meanwhile. Any other selection in
        /// the utility pane clears the database pane, so only one of the two holds a selection.
        /// </summary>
        private void ReportingPane_SelectionChanged(object sender, PaneEventArgs e)
        {
            if (!_suspendSelectionEvents)
            {
                _lastSelectedPane = sender as Pane;
                _lastSetObject = e.CurrentObject;

                IReportObject reportObject = e.CurrentObject as IReportObject;

                if (reportObject != null)
                {
                    _deselectOld = false;
                    contentPane.Spreadsheet.SelectLocalList(reportObject);
                    SetPanesObject(reportObject.List, false);
                }
                else if (sender is UtilityPane)
                {
                    // Deselect database pane selection.
                    databasePane.Deselect();
                }
                _deselectOld = true;
            }
        }

        /// <summary>
        /// The flag suspends selection events so that deselections made here do not re-enter this
        /// handler. The spreadsheet must first release its local list. Then the panes must accept
        /// the new object, using the proxy for the properties. On success, the title-tracking
        /// subscription moves from the old list to the new one. Either refusal cancels the change
        /// and activates the designer so the user sees the pending edit.
        /// </summary>
        private void ReportingPane_SelectionChanging(object sender, PaneSelectionChangingEventArgs e)
        {
            if (!_suspendSelectionEvents)
            {
                try
                {
                    _suspendSelectionEvents = true; // block infinite loop
                    _deselectOld = !(e.CurrentObject is IReportObject);
                    e.Cancel = !contentPane.Spreadsheet.DeselectLocalList();

                    if (e.Cancel)
                    {
                        _deselectOld = true;
                        ActivatePane(Panes.DesignerPane);
                    }
                    else
                    {
                        // The list that was tracked so far: the designer's list if it holds one,
                        // otherwise the object the pane is leaving.
                        IList oldList = listDesigner.List != null ? listDesigner.List : e.CurrentObject as IList;
                        IList list = e.NewObject as IList;

                        if (SetPanesObject(e.NewObject, false, e.NewObjectProxy))
                        {
                            if (oldList != null)
                            {
                                oldList.Updated -= new EventHandler<EventArgs>(List_Updated);
                            }
                            if (list != null)
                            {
                                list.Updated += new EventHandler<EventArgs>(List_Updated);
                            }
                            // Moving between the database and utility panes clears the selection
                            // in the pane left behind.
                            if ((sender == databasePane && _lastSelectedPane == utilityPane) ||
                                (sender == utilityPane && _lastSelectedPane == databasePane))
                            {
                                _lastSelectedPane.Deselect();
                            }
                        }
                        else
                        {
                            ActivatePane(Panes.DesignerPane);
                            e.Cancel = true;
                            _deselectOld = true;
                        }
                    }
                }
                catch (Exception)
                {
                    _deselectOld = true;
                    throw;
                }
                finally
                {
                    _suspendSelectionEvents = false;
                }
            }
        }

        /// <summary>
        /// A different list is loaded into the preview. The same list is only recomputed, and only
        /// when AutoCalculate is on.
        /// </summary>
        private void ListDesigner_ListChanged(object sender, ListEventArgs args)
        {
            if (previewPane.Visible)
            {
                if (previewPane.List != args.Object)
                {
                    SetPreviewPaneObject(args.Object);
                }
                else if (previewPane.AutoCalculate)
                {
                    previewPane.Calculate();
                }
            }
        }

        private void ListDesigner_ListSaved(object sender, ListEventArgs args)
        {
            if (contentPane.Spreadsheet.CurrentReport != null)
            {
                contentPane.Spreadsheet.OnListUpdated(args.Object);
            }
        }

        /// <summary>
        /// Supplies members for the designer from the open report's selection dependencies for the
        /// given alias and cube. Without an open report, or when the spreadsheet returns null,
        /// args.Members is left as the designer set it.
        /// </summary>
        private void ListDesigner_NeedCustomData(object sender, Torvodex.Reporting.Controls.DesignerCommon.CustomDataEventArgs args)
        {
            if (contentPane.Spreadsheet.CurrentReport != null)
            {
                List<string> customDataMembers = contentPane.Spreadsheet.GetReportSelectionDependencies(args.AliasName, args.CubeName);
                if (customDataMembers != null)
                {
                    args.Members = customDataMembers;
                }
            }
        }

        private void ListDesigner_PreviewList(object sender, ListEventArgs args)
        {
            Preview(args.Object);
        }

        /// <summary>
        /// When the designer appears it loads the database pane selection, and its errors are
        /// reported inside SetListDesignerObject, so the exception is dropped here. The same
        /// selection goes to a visible preview, which is calculated when AutoCalculate is on.
        /// </summary>
        private void ListDesigner_VisibleChanged(object sender, EventArgs e)
        {
            if (listDesigner.Visible)
            {
                object selection = databasePane.Selection;
                try
                {
                    SetListDesignerObject(selection, false);
                }
                catch (InvalidListDesignerException)
                {
                    // Error handled in SetListDesignerObject.
                }

                if (previewPane.Visible)
                {
                    SetPreviewPaneObject(selection);
                    if (previewPane.AutoCalculate)
                    {
                        previewPane.Calculate();
                    }
                }
            }
        }

        /// <summary>
        /// Renamed lists update the designer and preview titles. A sender that is not a list clears
        /// both titles.
        /// </summary>
        private void List_Updated(object sender, EventArgs e)
        {
            IList list = sender as IList;
            SetPaneTitle(Panes.DesignerPane, (list != null ? list.UniqueName : String.Empty));
            SetPaneTitle(Panes.PreviewPane, (list != null ? list.UniqueName : String.Empty));
        }

        /// <summary>
        /// Closing through the holder bypasses the ListDesignerVisible setter, so
        /// PaneVisibleChanged is raised here.
        /// </summary>
        private void ListDesignerHolder_Closing(object sender, EventArgs e)
        {
            listDesigner.DeselectList(false);

            if (PaneVisibleChanged != null)
            {
                PaneVisibleChanged(this, new OVPanesPaneEventArgs(Panes.DesignerPane, false));
            }
        }

        private void ListDesignerHolder_ControlDoubleClick(object sender, EventArgs e)
        {
            if (Docking != null)
            {
                Docking(this, new OVPanesDockingEventArgs(Panes.DesignerPane));
            }
        }

        /// <summary>
        /// The list is cleared first, and the setter then hides the pane and raises
        /// PaneVisibleChanged.
        /// </summary>
        private void PreviewPaneHolder_Closing(object sender, EventArgs e)
        {
            previewPane.List = null;
            PreviewPaneVisible = false;
        }

        private void PropertyPaneHolder_Closing(object sender, EventArgs e)
        {
            propertyPane.SelectedObject = null;
            PropertyPaneVisible = false;
        }

        /// <summary>
        /// Activating one panel deactivates every other panel and holder, and scripting, then marks
        /// the sender active. The sender is skipped in the deactivation, so it is never toggled off
        /// and on again.
        /// </summary>
        private void CollapsiblePane_PanelActivated(object sender, EventArgs e)
        {
            DeactivatePanes(sender);
            DeactivateCollapsiblePanels(sender);
            DeactivateScripting();

            CollapsiblePanel panel = sender as CollapsiblePanel;
            if (panel != null)
            {
                panel.Active = true;
            }
        }

        /// <summary>
        /// Same sequence as for panels, for the property, preview and designer holders.
        /// </summary>
        private void ControlHolder_Activated(object sender, EventArgs e)
        {
            DeactivatePanes(sender);
            DeactivateCollapsiblePanels(sender);
            DeactivateScripting();

            ControlHolder control = sender as ControlHolder;
            if (control != null)
            {
                control.Active = true;
            }
        }

        /// <summary>
        /// Executes main-window commands. History navigation selects the returned object in the
        /// report pane, which then runs the usual selection handlers. Back and Back1 step once,
        /// while Back2 to Back10 pass the command to BackBy to pick the step, and the Next commands
        /// work the same way. Clipboard commands go to the first focused target in this order:
        /// content pane, active text box, report, database, utility and, for Copy, preview.
        /// UpdateCommand enables the pane targets only for designer users.
        /// </summary>
        public void HandleCommand(MainCommands command, int originalCommand)
        {
            switch (command)
            {
                case MainCommands.Back:
                case MainCommands.Back1:
                    this.reportPane.Select(contentPane.History.Back());
                    break;
                case MainCommands.Back2:
                case MainCommands.Back3:
                case MainCommands.Back4:
                case MainCommands.Back5:
                case MainCommands.Back6:
                case MainCommands.Back7:
                case MainCommands.Back8:
                case MainCommands.Back9:
                case MainCommands.Back10:
                    this.reportPane.Select(contentPane.History.BackBy(command));
                    break;
                case MainCommands.Next:
                case MainCommands.Next1:
                    this.reportPane.Select(contentPane.History.Next());
                    break;
                case MainCommands.Next2:
                case MainCommands.Next3:
                case MainCommands.Next4:
                case MainCommands.Next5:
                case MainCommands.Next6:
                case MainCommands.Next7:
                case MainCommands.Next8:
                case MainCommands.Next9:
                case MainCommands.Next10:
                    this.reportPane.Select(contentPane.History.NextTo(command));
                    break;
                case MainCommands.ShowReportView:
                    Mode = ViewMode.ReportView;
                    break;
                case MainCommands.ShowQuickView:
                    Mode = ViewMode.QuickView;
                    break;
                case MainCommands.ShowDefinitionView:
                    Mode = ViewMode.DefinitionView;
                    break;
                case MainCommands.ShowPovs:
                    contentPane.PointOfViewsVisible = !contentPane.PointOfViewsVisible;
                    break;
                case MainCommands.PovLayout:
                    contentPane.ReadOnly = !contentPane.ReadOnly;
                    break;
                case MainCommands.DesignMode:
                    contentPane.Spreadsheet.DesignMode = !contentPane.Spreadsheet.DesignMode;
                    break;
                case MainCommands.ShowFormatToolbar:
                    contentPane.Spreadsheet.FormatToolbarVisible = !contentPane.Spreadsheet.FormatToolbarVisible;
                    break;
                case MainCommands.ShowDrawingToolbar:
                    contentPane.Spreadsheet.DrawingToolbarVisible = !contentPane.Spreadsheet.DrawingToolbarVisible;
                    break;
                case MainCommands.ShowObjectToolbar:
                    contentPane.Spreadsheet.ObjectToolbarVisible = !contentPane.Spreadsheet.ObjectToolbarVisible;
                    break;
                case MainCommands.ReportLinkMode_Hide:
                    contentPane.Spreadsheet.ReportLinkMode = LinkMode.Hide;
                    break;
                case MainCommands.ReportLinkMode_Permanent:
                    contentPane.Spreadsheet.ReportLinkMode = LinkMode.Permanent;
                    break;
                case MainCommands.ReportLinkMode_Hover:
                    contentPane.Spreadsheet.ReportLinkMode = LinkMode.Hover;
                    break;
                case MainCommands.Hyperblocks_All:
                    contentPane.Spreadsheet.HyperBlockMode = HyperBlockMode.All;
                    break;
                case MainCommands.Hyperblocks_Horizontal:
                    contentPane.Spreadsheet.HyperBlockMode = HyperBlockMode.Horizontal;
                    break;
                case MainCommands.Hyperblocks_Vertical:
                    contentPane.Spreadsheet.HyperBlockMode = HyperBlockMode.Vertical;
                    break;
                case MainCommands.Hyperblocks_None:
                    contentPane.Spreadsheet.HyperBlockMode = HyperBlockMode.None;
                    break;
                case MainCommands.DefineVisibleArea:
                    contentPane.Spreadsheet.ChangeVisibleArea(AreaAction.Add);
                    break;
                case MainCommands.RemoveVisibleArea:
                    contentPane.Spreadsheet.ChangeVisibleArea(AreaAction.Remove);
                    break;
                case MainCommands.DefineFixRange:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Both, AreaAction.Add);
                    break;
                case MainCommands.RemoveFixRange:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Both, AreaAction.Remove);
                    break;
                case MainCommands.RemoveAllFixRanges:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Both, AreaAction.RemoveAll);
                    break;
                case MainCommands.DefineHorFixRange:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Horizontal, AreaAction.Add);
                    break;
                case MainCommands.RemoveHorFixRange:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Horizontal, AreaAction.Remove);
                    break;
                case MainCommands.RemoveAllHorFixRanges:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Horizontal, AreaAction.RemoveAll);
                    break;
                case MainCommands.DefineVerFixRange:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Vertical, AreaAction.Add);
                    break;
                case MainCommands.RemoveVerFixRange:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Vertical, AreaAction.Remove);
                    break;
                case MainCommands.RemoveAllVerFixRanges:
                    contentPane.Spreadsheet.ChangeFreezeArea(AreaType.Vertical, AreaAction.RemoveAll);
                    break;
                case MainCommands.Cut:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.DoCut();
                        }
                        else
                        {
                            TextBox textBox = GetActiveEditBox();

                            if (textBox != null)
                            {
                                textBox.Cut();
                            }
                            else if (reportPane.ContainsFocus)
                            {
                                reportPane.HandleCommandForSelection(Torvodex.ListControls.ListViewCommands.Cut);
                            }
                            else if (databasePane.ContainsFocus)
                            {
                                databasePane.DoCutActiveNode();
                            }
                            else if (utilityPane.ContainsFocus)
                            {
                                utilityPane.DoCutActiveNode();
                            }
                        }
                    }
                    break;
                case MainCommands.Copy:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.DoCopy();
                        }
                        else
                        {
                            TextBox textBox = GetActiveEditBox();

                            if (textBox != null)
                            {
                                textBox.Copy();
                            }
                            else if (reportPane.ContainsFocus)
                            {
                                reportPane.HandleCommandForSelection(Torvodex.ListControls.ListViewCommands.Copy);
                            }
                            else if (databasePane.ContainsFocus)
                            {
                                databasePane.DoCopyActiveNode();
                            }
                            else if (utilityPane.ContainsFocus)
                            {
                                utilityPane.DoCopyActiveNode();
                            }
                            else if (previewPane.ContainsFocus)
                            {
                                previewPane.CopySelection();
                            }
                        }
                    }
                    break;
                case MainCommands.Paste:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.DoPaste(false);
                        }
                        else
                        {
                            TextBox textBox = GetActiveEditBox();

                            if (textBox != null)
                            {
                                textBox.Paste();
                            }
                            else if (reportPane.ContainsFocus)
                            {
                                reportPane.HandleCommandForSelection(Torvodex.ListControls.ListViewCommands.Paste);
                            }
                            else if (databasePane.ContainsFocus)
                            {
                                databasePane.DoPasteOnActiveNode();
                            }
                            else if (utilityPane.ContainsFocus)
                            {
                                utilityPane.DoPasteOnActiveNode();
                            }
                        }
                    }
                    break;
                case MainCommands.PasteSpecial:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.DoPaste(true);
                        }
                    }
                    break;
                case MainCommands.Undo:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.DoUndo();
                        }
                        else
                        {
                            TextBox textBox = GetActiveEditBox();
                            if (textBox != null)
                            {
                                textBox.Undo();
                            }
                        }
                    }
                    break;
                case MainCommands.Redo:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.DoRedo();
                        }
                    }
                    break;
                case MainCommands.Search:
                    if (contentPane.HasFocus)
                    {
                        contentPane.DoSearch(false);
                    }
                    break;
                case MainCommands.Replace:
                    if (contentPane.HasFocus)
                    {
                        contentPane.DoSearch(true);
                    }
                    break;
                case MainCommands.GoTo:
                    if (contentPane.HasFocus)
                    {
                        contentPane.DoGoto();
                    }
                    break;
                case MainCommands.PrintSetup:
                    contentPane.Spreadsheet.ShowPrintSetup();
                    break;
                case MainCommands.PrintPreview:
                    contentPane.Spreadsheet.PrintPreview = !contentPane.Spreadsheet.PrintPreview;
                    break;
                case MainCommands.FullScreen:
                    contentPane.Spreadsheet.StartFullScreen();
                    break;
                case MainCommands.FullScreenOff:
                    contentPane.Spreadsheet.RestoreStateAfterFullScreen();
                    break;
                // The setting and the live container are toggled together, and the container is
                // skipped when it does not exist.
                case MainCommands.AutoCollapseRE:
                    {
                        var autoCollapse = Settings.Instance.AutoCollapseReportingPanes;
                        Settings.Instance.AutoCollapseReportingPanes = !autoCollapse;
                        if (reportingPanes != null)
                        {
                            reportingPanes.AutoCollapse = !autoCollapse;
                        }
                    }
                    break;
                case MainCommands.Print:
                    if (contentPane.OpenedReport != null)
                    {
                        this.ReportPane.Document.Print(contentPane.OpenedReport);
                    }
                    else if (contentPane.OpenedBook != null)
                    {
                        this.ReportPane.Document.Print(contentPane.OpenedBook);
                    }
                    break;
                // With no report open, the book must pass the save check first. The book is always
                // passed, and the report only if it is executable. Example: a template report is
                // open, so reportBase is not null and no save check runs, but IsExecutableReport
                // is false and the wizard gets a null report.
                case MainCommands.PrintWizard:
                    {
                        ExportAndPrintManager exportAndPrintManager = new ExportAndPrintManager(session,
                            contentPane.ScriptManager, contentPane.Spreadsheet.Callback);
                        IReportBase reportBase = contentPane.OpenedReport;
                        IBook book = contentPane.OpenedBook;
                        // Check if the report has to be saved.
                        if (reportBase == null && !this.ContentPane.CheckForSaving(book))
                        {
                            return;
                        }

                        exportAndPrintManager.ShowPrintWizard(book, (IsExecutableReport(reportBase) ? reportBase : null));
                    }
                    break;
                case MainCommands.Export:
                case MainCommands.ExportPdf:
                case MainCommands.ExportXls:
                case MainCommands.ExportHtml:
                    {
                        // The generic Export command falls back to PDF. An XLS request becomes
                        // XLSX when the catalog's DefaultReportExportType setting is 0.
                        ScheduleOutputFormat outputFormat;
                        switch (command)
                        {
                            case MainCommands.ExportPdf:
                                outputFormat = ScheduleOutputFormat.PDF;
                                break;
                            case MainCommands.ExportXls:
                                outputFormat = ScheduleOutputFormat.XLS;
                                break;
                            case MainCommands.ExportHtml:
                                outputFormat = ScheduleOutputFormat.HTML4;
                                break;
                            default:
                                outputFormat = ScheduleOutputFormat.PDF;
                                break;
                        }

                        // Change export format from xls to xlsx based on settings.
                        if (outputFormat == ScheduleOutputFormat.XLS &&
                            Session.Connection.Connection.ReportCatalog.RealReporting.Settings.DefaultReportExportType == 0)
                        {
                            outputFormat = ScheduleOutputFormat.XLSX;
                        }

                        // An open executable report is exported in preference to an open book.
                        if (contentPane.OpenedReport != null && IsExecutableReport(contentPane.OpenedReport))
                        {
                            this.ReportPane.Document.ExportWizard(contentPane.OpenedReport, outputFormat);
                        }
                        else if (contentPane.OpenedBook != null)
                        {
                            this.ReportPane.Document.ExportWizard(contentPane.OpenedBook, outputFormat);
                        }
                    }
                    break;
                case MainCommands.ExportOther:
                    if (contentPane.OpenedReport != null)
                    {
                        this.ReportPane.Document.Export(contentPane.OpenedReport);
                    }
                    else if (contentPane.OpenedBook != null)
                    {
                        this.ReportPane.Document.Export(contentPane.OpenedBook);
                    }
                    break;
                case MainCommands.ExportWizard:
                    {
                        ExportAndPrintManager exportAndPrintManager = new ExportAndPrintManager(session,
                            contentPane.ScriptManager, contentPane.Spreadsheet.Callback);
                        IReportBase reportBase = contentPane.OpenedReport;
                        IBook book = contentPane.OpenedBook;
                        // Check if the report has to be saved.
                        if (reportBase == null && !this.ContentPane.CheckForSaving(book))
                        {
                            return;
                        }

                        exportAndPrintManager.ShowExportWizard(book, (IsExecutableReport(reportBase) ? reportBase : null));
                    }
                    break;
                case MainCommands.Import:
                    reportPane.HandleCommandForSelection(ReportPaneCommands.Import);
                    break;
                case MainCommands.ExportContent:
                    reportPane.Document.ExportContent();
                    break;
                case MainCommands.ImportContent:
                    // Imported content can affect all three trees, so the report pane document and
                    // both the database and utility panes are refreshed, but only after a
                    // successful import.
                    if (reportPane.Document.ImportContent() == ActionResult.Success)
                    {
                        reportPane.Document.Refresh();
                        databasePane.RefreshAll();
                        utilityPane.RefreshAll();
                    }
                    break;
                case MainCommands.StringTable:
                    using (StringTableForm commentForm = new StringTableForm(session.Connection.Connection, StringTableMode.ReadOnly))
                    {
                        commentForm.MultiSelection = true;
                        commentForm.ShowDialog(Session.Application.Context.MainWindow);
                    }
                    break;
                case MainCommands.Language:
                    session.ReportingForms.LanguagesForm();
                    break;
                case MainCommands.DatabaseConnections:
                    using (Torvodex.Reporting.Forms.DBAliasUserSettingsForm form = new Torvodex.Reporting.Forms.DBAliasUserSettingsForm(session.Connection.Connection, Torvodex.Reporting.Forms.DBAliasUserSettingsForm.Mode.Administration))
                    {
                        form.Initialize(null, null);
                        form.ShowDialog(Session.Application.Context.MainWindow);
                    }
                    break;
                case MainCommands.DatabaseManagement:
                    using (DatabasePropertiesForm databasePropertiesForm = new DatabasePropertiesForm(session.Connection.Connection))
                    {
                        databasePropertiesForm.ShowDialog(Session.Application.Context.MainWindow);
                    }
                    break;
                case MainCommands.Settings:
                    EditSettings(null);
                    break;
                case MainCommands.ChangePassword:
                    // We only work with a UserPasswordDialog if the connection of the OV is from SSOlegacy
                    using (ChangeUserPasswordForm ForcePasswordChangeForm = new ChangeUserPasswordForm(session.Connection.Connection))
                    {
                        ForcePasswordChangeForm.ShowDialog(Session.Application.Context.MainWindow);
                    }
                    break;
                case MainCommands.ReportWizard:
                    {
                        ReportWizardInfo info = new ReportWizardInfo(session, contentPane.Spreadsheet.Context, (mode == ViewMode.ReportView));
                        info.Folder = reportPane.SelectedFolder;
                        info.Template = reportPane.SelectedReport as IReportTemplate;
                        info.PreselectionPurpose = true;
                        // The wizard returns the new report through Tag. The parent is selected
                        // and refreshed so the new node exists, and then the report itself is
                        // selected.
                        using (ReportWizard wizard = new ReportWizard(info, false))
                        {
                            if (wizard.ShowDialog(Session.Application.Context.MainWindow) == DialogResult.OK)
                            {
                                IReportBase report = wizard.Tag as IReportBase;
                                reportPane.Select(report.Parent);
                                reportPane.RefreshSelection(true);
                                reportPane.Select(report);
                            }
                        }
                    }
                    break;
                case MainCommands.ReportWizard_Report:
                    {
                        ReportWizardInfo info = new ReportWizardInfo(session, contentPane.Spreadsheet.Context, (mode == ViewMode.ReportView));
                        info.Report = contentPane.Spreadsheet.CurrentReport as IReport;
                        using (ReportWizard wizard = new ReportWizard(info, true))
                        {
                            // In definition view the spreadsheet's automatic calculation is
                            // switched off while the wizard is open and switched on again when it
                            // closes.
                            if (mode == ViewMode.DefinitionView)
                            {
                                // Deactivate auto calculation if it was active
                                contentPane.Spreadsheet.AutoCalculate = false;
                                wizard.ShowDialog(Session.Application.Context.MainWindow);
                                // Reactivate auto calculation
                                contentPane.Spreadsheet.AutoCalculate = true;
                            }
                            else
                            {
                                wizard.ShowDialog(Session.Application.Context.MainWindow);
                            }
                        }
                    }
                    break;
                case MainCommands.FormulaWizard:
                    contentPane.Spreadsheet.ShowFormulaWizard();
                    break;
                case MainCommands.Save:
                    contentPane.Save();
                    break;
                case MainCommands.Splasher:
                    contentPane.Spreadsheet.ShowSplasher();
                    break;
                case MainCommands.SpreadsheetCommand:
                    contentPane.Spreadsheet.HandleCommand(originalCommand);
                    break;
            }
        }

        /// <summary>
        /// Builds StartupReportInfo from the catalog, opens the settings dialog on the requested
        /// page if one is given, and applies the results only on OK. These are the designer's
        /// autosave flag, the open spreadsheet's view settings, the startup mode and report when
        /// the dialog reported them modified, the history state and the database pane's optional
        /// nodes.
        /// </summary>
        private void EditSettings(Type selection = null)
        {
            IReportCatalog catalog = session.Connection.Connection.ReportCatalog.RealReporting;

            StartupReportInfo startupInfo = new StartupReportInfo();
            startupInfo.StartupMode = catalog.Settings.StartupMode;
            if (catalog.Settings.StartupMode == StartupMode.OpenReport)
            {
                startupInfo.StartReport = session.Connection.Connection.ReportCatalog.RealReporting.FindReport(catalog.Settings.StartReportUName);
            }

            using (SettingsForm settings = new SettingsForm(session.Connection.Connection, startupInfo))
            {
                if (selection != null)
                {
                    settings.Select(selection);
                }
                if (settings.ShowDialog(Session.Application.Context.MainWindow) == DialogResult.OK)
                {
                    if (listDesigner != null)
                    {
                        listDesigner.AutoSave = session.Connection.Connection.ReportCatalog.RealReporting.Settings.SaveListsAutomatically;
                    }

                    // Update current spread sheet's settings if a report is currently opened.
                    if (contentPane.Spreadsheet.CurrentReport != null)
                    {
                        contentPane.Spreadsheet.UpdateViewSettings();
                    }

                    if (startupInfo.Modified)
                    {
                        catalog.Settings.StartupMode = startupInfo.StartupMode;
                        if (startupInfo.StartupMode == StartupMode.OpenReport)
                        {
                            catalog.Settings.StartReportUName = startupInfo.StartReport.UniqueName;
                        }
                    }
                    reportPane.Document.RefreshHistoryState();
                    if (databasePane != null)
                    {
                        databasePane.RefreshOptionalNodesVisibility();
                    }
                }
            }
        }

        /// <summary>
        /// Sets the enabled, checked and text state of each command, mirroring the routing in
        /// HandleCommand. Commands not listed fall into the default and are disabled.
        /// </summary>
        public void UpdateCommand(MainCommands command, int lOriginalCommand, IUpdateCommandHandler handler)
        {
            IReportBase openReport = contentPane.OpenedReport;

            switch (command)
            {
                case MainCommands.Back:
                    handler.SetEnable(contentPane.History.CanBack);
                    break;
                case MainCommands.Next:
                    handler.SetEnable(contentPane.History.CanNext);
                    break;
                case MainCommands.DefineVisibleArea:
                case MainCommands.RemoveVisibleArea:
                case MainCommands.DefineFixRange:
                case MainCommands.RemoveAllFixRanges:
                case MainCommands.DefineHorFixRange:
                case MainCommands.RemoveAllHorFixRanges:
                case MainCommands.DefineVerFixRange:
                case MainCommands.RemoveAllVerFixRanges:
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                // Removing a freeze range of a given orientation is enabled only when the
                // spreadsheet actually has one of that orientation.
                case MainCommands.RemoveFixRange:
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView && contentPane.Spreadsheet.HasFreezeArea(AreaType.Both)));
                    break;
                case MainCommands.RemoveHorFixRange:
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView && contentPane.Spreadsheet.HasFreezeArea(AreaType.Horizontal)));
                    break;
                case MainCommands.RemoveVerFixRange:
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView && contentPane.Spreadsheet.HasFreezeArea(AreaType.Vertical)));
                    break;
                case MainCommands.Cut:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.UpdateCut(handler);
                        }
                        else
                        {
                            // Only designer users have text boxes and pane trees to act on. For
                            // others, and when no target has focus, the command is disabled. A
                            // text box allows Cut only with a non-empty selection.
                            if (session.IsDesignerUser)
                            {
                                TextBox textBox = GetActiveEditBox();

                                if (textBox != null)
                                {
                                    handler.SetEnable(textBox.SelectionLength > 0);
                                    return;
                                }
                                else if (reportPane.ContainsFocus)
                                {
                                    handler.SetEnable(reportPane.UpdateCommandForSelection(Torvodex.ListControls.ListViewCommands.Cut));
                                    return;
                                }
                                else if (databasePane.ContainsFocus)
                                {
                                    handler.SetEnable(databasePane.CanCutActiveNode());
                                    return;
                                }
                                else if (utilityPane.ContainsFocus)
                                {
                                    handler.SetEnable(utilityPane.CanCutActiveNode());
                                    return;
                                }
                            }
                            handler.SetEnable(false);
                        }
                    }
                    break;
                case MainCommands.Copy:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.UpdateCopy(handler);
                        }
                        else
                        {
                            if (session.IsDesignerUser)
                            {
                                TextBox textBox = GetActiveEditBox();

                                if (textBox != null)
                                {
                                    handler.SetEnable(textBox.SelectionLength > 0);
                                    return;
                                }
                                else if (reportPane.ContainsFocus)
                                {
                                    handler.SetEnable(reportPane.UpdateCommandForSelection(Torvodex.ListControls.ListViewCommands.Copy));
                                    return;
                                }
                                else if (databasePane.ContainsFocus)
                                {
                                    handler.SetEnable(databasePane.CanCopyActiveNode());
                                    return;
                                }
                                else if (utilityPane.ContainsFocus)
                                {
                                    handler.SetEnable(utilityPane.CanCopyActiveNode());
                                    return;
                                }
                                else if (previewPane.ContainsFocus)
                                {
                                    handler.SetEnable(previewPane.CanCopySelection());
                                    return;
                                }
                            }
                            handler.SetEnable(false);
                        }
                    }
                    break;
                case MainCommands.Paste:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.UpdatePaste(handler, false);
                        }
                        else
                        {
                            if (session.IsDesignerUser)
                            {
                                TextBox textBox = GetActiveEditBox();

                                if (textBox != null)
                                {
                                    // A text box accepts Paste only when the clipboard holds text.
                                    handler.SetEnable(Clipboard.ContainsText());
                                    return;
                                }
                                else if (reportPane.ContainsFocus)
                                {
                                    handler.SetEnable(reportPane.UpdateCommandForSelection(Torvodex.ListControls.ListViewCommands.Paste));
                                    return;
                                }
                                else if (databasePane.ContainsFocus)
                                {
                                    handler.SetEnable(databasePane.CanPasteOnActiveNode());
                                    return;
                                }
                                else if (utilityPane.ContainsFocus)
                                {
                                    handler.SetEnable(utilityPane.CanPasteOnActiveNode());
                                    return;
                                }
                            }
                            handler.SetEnable(false);
                        }
                    }
                    break;
                case MainCommands.PasteSpecial:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.UpdatePaste(handler, true);
                        }
                        else
                        {
                            handler.SetEnable(false);
                        }
                    }
                    break;
                case MainCommands.Undo:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.UpdateUndo(handler);
                        }
                        else
                        {
                            if (session.IsDesignerUser)
                            {
                                TextBox textBox = GetActiveEditBox();
                                if (textBox != null)
                                {
                                    handler.SetEnable(textBox.CanUndo);
                                    return;
                                }
                            }
                            handler.SetEnable(false);
                        }
                    }
                    break;
                case MainCommands.Redo:
                    {
                        if (contentPane.HasFocus)
                        {
                            contentPane.UpdateRedo(handler);
                        }
                        else
                        {
                            handler.SetEnable(false);
                        }
                    }
                    break;
                case MainCommands.Search:
                    if (contentPane.HasFocus)
                    {
                        contentPane.UpdateSearch(handler, false);
                    }
                    else
                    {
                        handler.SetEnable(false);
                    }
                    break;
                case MainCommands.Replace:
                    if (contentPane.HasFocus)
                    {
                        contentPane.UpdateSearch(handler, true);
                    }
                    else
                    {
                        handler.SetEnable(false);
                    }
                    break;
                case MainCommands.GoTo:
                    if (contentPane.HasFocus)
                    {
                        contentPane.UpdateGoto(handler);
                    }
                    else
                    {
                        handler.SetEnable(false);
                    }
                    break;
                case MainCommands.PrintSetup:
                    // Print setup applies to any open report except templates.
                    handler.SetEnable((openReport != null && openReport.Type != ReportType.Template));
                    break;
                case MainCommands.PrintPreview:
                    handler.SetCheck(contentPane.Spreadsheet.PrintPreview);
                    handler.SetEnable(IsExecutableReport(openReport) && mode == ViewMode.ReportView);
                    break;
                case MainCommands.Print:
                    handler.SetEnable((IsExecutableReport(openReport) && mode == ViewMode.ReportView) || contentPane.OpenedBook != null);
                    break;
                case MainCommands.PrintWizard:
                    handler.SetEnable(true);
                    break;
                case MainCommands.Export:
                    handler.SetEnable((IsExecutableReport(openReport) && mode == ViewMode.ReportView) || contentPane.OpenedBook != null);
                    break;
                case MainCommands.ExportPdf:
                case MainCommands.ExportXls:
                case MainCommands.ExportHtml:
                    handler.SetEnable(IsExecutableReport(openReport) && mode == ViewMode.ReportView);
                    break;
                case MainCommands.ExportOther:
                    handler.SetEnable(session.IsDesignerUser && (contentPane.OpenedReport != null || contentPane.OpenedBook != null));
                    break;
                case MainCommands.ExportWizard:
                    handler.SetEnable(true);
                    break;
                case MainCommands.Import:
                    handler.SetEnable(session.IsDesignerUser && reportPane.UpdateCommandForSelection(ReportPaneCommands.Import));
                    break;
                case MainCommands.ExportContent:
                    handler.SetEnable(session.IsDesignerUser);
                    break;
                case MainCommands.ImportContent:
                    handler.SetEnable(session.IsDesignerUser);
                    break;
                case MainCommands.HyperblockFormats:
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.StringTable:
                    handler.SetEnable(session.IsDesignerUser);
                    break;
                case MainCommands.Language:
                case MainCommands.DatabaseConnections:
                    handler.SetEnable(true);
                    break;
                case MainCommands.Settings:
                    handler.SetEnable(true);
                    break;

                case MainCommands.DatabaseManagement:
                    // Requires a designer user whose project permission includes the Create flag.
                    handler.SetEnable((session.IsDesignerUser && ((session.Connection.Connection.Project.Permission & AlnoLix.ObjectModel.Permission.Create) == AlnoLix.ObjectModel.Permission.Create)));
                    break;
                case MainCommands.ChangePassword:
                    // Only available with Legacy authentication
                    handler.SetEnable(session.Connection.Connection.Connection.Authentication.Type == AlnoLix.ObjectModel.SsoType.Legacy);
                    break;
                case MainCommands.ReportWizard:
                    handler.SetEnable(session.IsDesignerUser);
                    break;
                case MainCommands.ReportWizard_Report:
                    // Enabled only for an open Normal report outside quick view whose settings
                    // allow editing parameter values.
                    handler.SetEnable((openReport != null && openReport.Type == ReportType.Normal && mode != ViewMode.QuickView && openReport.Settings.EditParameterValues));
                    break;
                case MainCommands.FormulaWizard:
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.Save:
                    // Designer users can always save. Other users can save only an open scheduled
                    // task, and only with the EditScheduleTask special permission.
                    handler.SetEnable((session.IsDesignerUser || (contentPane.OpenedTask != null && ((session.Connection.Connection.ReportCatalog.RealReporting.SpecialPermission & SpecialPermission.EditScheduleTask) == SpecialPermission.EditScheduleTask))));
                    break;
                case MainCommands.Splasher:
                    handler.SetEnable((mode == ViewMode.ReportView && openReport != null && contentPane.Spreadsheet.CanSplash() && session.Connection.Connection.ReportCatalog.RealReporting.Settings.EnableSplashing));
                    break;
                case MainCommands.SpreadsheetCommand:
                    {
                        if (openReport != null)
                        {
                            contentPane.Spreadsheet.UpdateCommand(lOriginalCommand, handler);
                        }
                        else
                        {
                            handler.SetEnable(false);
                        }
                    }
                    break;
                case MainCommands.ShowReportView:
                    handler.SetCheck(mode == ViewMode.ReportView);
                    handler.SetEnable(true);
                    break;
                case MainCommands.ShowQuickView:
                    handler.SetCheck(mode == ViewMode.QuickView);
                    handler.SetEnable(session.IsDesignerUser && (openReport != null));
                    break;
                case MainCommands.ShowDefinitionView:
                    handler.SetCheck(mode == ViewMode.DefinitionView);
                    // Definition view is available for designer users when no report is open. With
                    // a report open, the report must not be Forbidden, AdHoc or XSLT.
                    handler.SetEnable(session.IsDesignerUser && ((openReport == null || (openReport.CheckStatus != CheckStatus.Forbidden &&
                                                                                         openReport.Type != ReportType.AdHoc &&
                                                                                         openReport.Type != ReportType.XSLT))));
                    break;
                case MainCommands.PovLayout:
                    {
                        IFolder selectedFolder = reportPane.SelectedFolder;
                        handler.SetCheck(!contentPane.ReadOnly);
                        // POV layout editing is enabled only for a root POV folder that is not
                        // Forbidden. The check mark shows the inverse of the content pane's
                        // read-only state.
                        handler.SetEnable((selectedFolder != null && selectedFolder.Type == FolderType.POVFolder && selectedFolder.IsRootFolder && selectedFolder.CheckStatus != CheckStatus.Forbidden));
                    }
                    break;
                case MainCommands.ShowPovs:
                    handler.SetCheck(contentPane.PointOfViewsVisible);
                    handler.SetEnable((openReport != null));
                    break;
                case MainCommands.DesignMode:
                    handler.SetCheck(contentPane.Spreadsheet.DesignMode);
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.ShowFormatToolbar:
                    handler.SetCheck(contentPane.Spreadsheet.FormatToolbarVisible);
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.ShowDrawingToolbar:
                    handler.SetCheck(contentPane.Spreadsheet.DrawingToolbarVisible);
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.ShowObjectToolbar:
                    handler.SetCheck(contentPane.Spreadsheet.ObjectToolbarVisible);
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.ReportLinkMode_Hide:
                    handler.SetCheck(contentPane.Spreadsheet.ReportLinkMode == LinkMode.Hide);
                    handler.SetEnable((openReport != null));
                    break;
                case MainCommands.ReportLinkMode_Permanent:
                    handler.SetCheck(contentPane.Spreadsheet.ReportLinkMode == LinkMode.Permanent);
                    handler.SetEnable((openReport != null));
                    break;
                case MainCommands.ReportLinkMode_Hover:
                    handler.SetCheck(contentPane.Spreadsheet.ReportLinkMode == LinkMode.Hover);
                    handler.SetEnable((openReport != null));
                    break;
                case MainCommands.Hyperblocks_All:
                    handler.SetCheck(contentPane.Spreadsheet.HyperBlockMode == HyperBlockMode.All);
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.Hyperblocks_Horizontal:
                    handler.SetCheck(contentPane.Spreadsheet.HyperBlockMode == HyperBlockMode.Horizontal);
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.Hyperblocks_Vertical:
                    handler.SetCheck(contentPane.Spreadsheet.HyperBlockMode == HyperBlockMode.Vertical);
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.Hyperblocks_None:
                    handler.SetCheck(contentPane.Spreadsheet.HyperBlockMode == HyperBlockMode.None);
                    handler.SetEnable((openReport != null && mode == ViewMode.DefinitionView));
                    break;
                case MainCommands.FullScreen:
                    handler.SetEnable(openReport != null);
                    break;
                case MainCommands.AutoCollapseRE:
                    handler.SetCheck(Settings.Instance.AutoCollapseReportingPanes);
                    handler.SetEnable(true);
                    break;
                case MainCommands.Back1:
                case MainCommands.Back2:
                case MainCommands.Back3:
                case MainCommands.Back4:
                case MainCommands.Back5:
                case MainCommands.Back6:
                case MainCommands.Back7:
                case MainCommands.Back8:
                case MainCommands.Back9:
                case MainCommands.Back10:
                    // Each numbered history entry gets its enabled state and its caption from the
                    // history.
                    string backText;
                    handler.SetEnable(contentPane.History.UpdateBackCommand(command, out backText));
                    handler.SetText(backText);
                    break;
                case MainCommands.Next1:
                case MainCommands.Next2:
                case MainCommands.Next3:
                case MainCommands.Next4:
                case MainCommands.Next5:
                case MainCommands.Next6:
                case MainCommands.Next7:
                case MainCommands.Next8:
                case MainCommands.Next9:
                case MainCommands.Next10:
                    string nextText;
                    handler.SetEnable(contentPane.History.UpdateNextCommand(command, out nextText));
                    handler.SetText(nextText);
                    break;
                default:
                    handler.SetEnable(false);
                    break;
            }
        }

        /// <summary>
        /// Returns the window that Win32.GetActiveWindow reports, but only if it is a TextBox, and
        /// null otherwise. The clipboard and undo commands use it to reach a text box being edited.
        /// </summary>
        internal static TextBox GetActiveEditBox()
        {
            Control activeWindow = Win32.GetActiveWindow();
            if (activeWindow != null)
            {
                return activeWindow as TextBox;
            }

            return null;
        }

        /// <summary>
        /// A local list with _deselectOld set clears both panes. Any other list is selected with
        /// events suspended: string lists in the utility pane, every other list in the database
        /// pane, and the pane holding it is activated. A NotImplementedException from the pane is
        /// reported as an unsupported list.
        /// </summary>
        private void SelectPaneList(IList list)
        {
            if (list != null)
            {
                if ((list.Type & ObjectModelType.LocalList) == ObjectModelType.LocalList
                    && _deselectOld)
                {
                    // same list multiple times
                    databasePane.Deselect();
                    utilityPane.Deselect();
                }
                else
                {
                    _suspendSelectionEvents = true;
                    try
                    {
                        if ((list.Type & ObjectModelType.String) == ObjectModelType.String)
                        {
                            // Utility pane.
                            utilityPane.SelectGlobalStringList(list);
                            ActivatePane(Panes.UtilityPane);
                        }
                        else
                        {
                            // Database pane.
                            databasePane.SelectGlobalList(list);
                            ActivatePane(Panes.DatabasePane);
                        }
                    }
                    catch (NotImplementedException)
                    {
                        session.Connection.Connection.Parent.Messages.Error(Resources.Strings.Error_NotSupportedListed, list.UniqueName);
                    }
                    _suspendSelectionEvents = false;
                }
            }
        }

        /// <summary>
        /// Always clears the current selection first. Only global lists that are not string lists
        /// are selected again. Example: a global string list leaves the database pane with no
        /// selection.
        /// </summary>
        private void SetDatabasePaneObject(IList list)
        {
            if (databasePane != null)
            {
                databasePane.Deselect();
                if (list != null)
                {
                    _suspendSelectionEvents = true;
                    if ((list.Type & ObjectModelType.GlobalList) == ObjectModelType.GlobalList && (list.Type & ObjectModelType.String) != ObjectModelType.String)
                    {
                        try
                        {
                            databasePane.SelectGlobalList(list);
                        }
                        catch (System.NotImplementedException)
                        {
                            session.Connection.Connection.Parent.Messages.Error(Resources.Strings.Error_NotSupportedListed, list.UniqueName);
                        }
                    }
                    _suspendSelectionEvents = false;
                }
            }
        }

        /// <summary>
        /// Returns true when there is no visible designer. Client, datalink and relational lists
        /// have modal designers, so they are handled as if there were no list. A false result means
        /// the designer refused to give up its current list or to accept the new one. The title
        /// changes only on success.
        /// </summary>
        private bool SetListDesignerObject(object Object, bool discardChanges)
        {
            _listSuccesfullySet = true;
            if (listDesigner != null && (listDesigner.Visible))
            {
                IList list = Object as IList;

                // Filter out incompatible lists.
                if (list != null)
                {
                    if ((list.Type & ObjectModelType.ClientList) == ObjectModelType.ClientList ||
                        (list.Type & ObjectModelType.DatalinkList) == ObjectModelType.DatalinkList ||
                        (list.Type & ObjectModelType.RelationalList) == ObjectModelType.RelationalList)
                    {
                        list = null;
                    }
                }

                if (list == null)
                {
                    if (!listDesigner.DeselectList(discardChanges))
                    {
                        _listSuccesfullySet = false;
                    }
                }
                else if (!listDesigner.SelectList(list, true))
                {
                    _listSuccesfullySet = false;
                }

                if (_listSuccesfullySet)
                {
                    SetPaneTitle(Panes.DesignerPane, (list != null ? list.UniqueName : ""));
                }
            }

            return _listSuccesfullySet;
        }

        private bool SetPanesObject(object Object, bool discardChanges)
        {
            return SetPanesObject(Object, discardChanges, null);
        }

        /// <summary>
        /// The designer runs first because it is the only pane that can veto. A veto returns false
        /// and leaves the property and preview panes unchanged. Its InvalidListDesignerException is
        /// swallowed, and the other panes are still updated. The property pane gets the proxy when
        /// one is supplied, and the preview always gets the real object.
        /// </summary>
        private bool SetPanesObject(object Object, bool discardChanges, object proxyObject)
        {
            try
            {
                if (!SetListDesignerObject(Object, discardChanges))
                {
                    return false;
                }
            }
            catch (InvalidListDesignerException)
            {
                // Error handled in SetListDesignerObject.
            }

            SetPropertiesPaneObject((proxyObject != null ? proxyObject : Object));
            SetPreviewPaneObject(Object, discardChanges);

            return true;
        }

        private void SetPreviewPaneObject(object obj)
        {
            SetPreviewPaneObject(obj, false);
        }

        /// <summary>
        /// Does nothing while the preview is hidden. The type checks run in order and the first
        /// match wins. A list is reassigned only when it differs, a dimension shows its default
        /// hierarchy or else its first one, and a level is titled "parent/level". An IExportService
        /// leaves the preview unchanged. Anything else, including null, clears the preview after
        /// passing discardChanges to SetElementBrowserDeleting.
        /// </summary>
        private void SetPreviewPaneObject(object obj, bool discardChanges)
        {
            if (previewPane != null && previewPane.Visible)
            {
                if (obj is IList)
                {
                    IList list = obj as IList;
                    if (previewPane.List != list)
                    {
                        // Update Preview Pane List
                        previewPane.List = list;
                        SetPaneTitle(Panes.PreviewPane, list.UniqueName);
                    }
                }
                else if (obj is IHierarchyBase)
                {
                    IHierarchyBase hierarchy = obj as IHierarchyBase;
                    // Update Preview Pane Hierarchy
                    previewPane.Hierarchy = hierarchy;
                    SetPaneTitle(Panes.PreviewPane, hierarchy.DisplayName);
                }
                else if (obj is IDimension)
                {
                    IDimension dimension = obj as IDimension;
                    // Determine default Hierarchy
                    IHierarchyBase hierarchy = dimension.Hierarchies[dimension.DefaultHierarchyUniqueName];
                    if (hierarchy == null && dimension.Hierarchies.Count > 0)
                    {
                        hierarchy = dimension.Hierarchies[0];
                    }

                    // Update Preview Pane Hierarchy
                    if (hierarchy != null)
                    {
                        previewPane.Hierarchy = hierarchy;
                        SetPaneTitle(Panes.PreviewPane, hierarchy.DisplayName);
                    }
                    else
                    {
                        previewPane.List = null;
                        SetPaneTitle(Panes.PreviewPane, "");
                    }
                }
                else if (obj is IExportService)
                {
                }
                else if (obj is ILevel)
                {
                    ILevel level = obj as ILevel;
                    previewPane.Level = level;
                    if (level.Parent != null)
                    {
                        SetPaneTitle(Panes.PreviewPane, String.Format("{0}/{1}", level.Parent.DisplayName, level.DisplayName));
                    }
                    else
                    {
                        SetPaneTitle(Panes.PreviewPane, level.DisplayName);
                    }
                }
                else
                {
                    previewPane.SetElementBrowserDeleting(discardChanges);
                    previewPane.List = null;

                    SetPaneTitle(Panes.PreviewPane, "");
                }
            }
        }

        /// <summary>
        /// Hidden property panes are skipped, which is why the visibility setter replays
        /// _lastSetObject. The title comes from the pane's caption for the object and is empty for
        /// null.
        /// </summary>
        private void SetPropertiesPaneObject(object o)
        {
            if (propertyPane != null && propertyPane.Visible)
            {
                propertyPane.SelectedObject = o;
                SetPaneTitle(Panes.PropertyPane, (o != null ? PropertiesPane.GetCaptionForObject(o) : string.Empty));
            }
        }

        /// <summary>
        /// Events are suspended so that selecting the object in the utility pane does not re-enter
        /// ReportingPane_SelectionChanged. A null object leaves the current selection alone.
        /// </summary>
        private void SetUtilityPaneObject(Torvodex.Reporting.ObjectModel.onVision.IReportObject reportObject)
        {
            if (reportObject != null)
            {
                _suspendSelectionEvents = true;
                utilityPane.SelectReportObject(reportObject);
                _suspendSelectionEvents = false;
            }
        }

        private void SetViewMode(ViewMode newMode)
        {
            mode = contentPane.SetMode(newMode);
        }

        /// <summary>
        /// Releases a list only when the last pane object is a list, and returns true at once
        /// otherwise. When the designer refuses, it returns false and changes nothing. Otherwise it
        /// clears the properties and preview, clears the database and utility selections unless
        /// _deselectOld is false, and forgets both cached objects.
        /// </summary>
        private bool DelectList()
        {
            if (!(_lastSetObject is IList))
            {
                return true;
            }

            if (!SetListDesignerObject(null, false))
            {
                return false;
            }

            SetPropertiesPaneObject(null);
            SetPreviewPaneObject(null);
            if (_deselectOld && databasePane != null && utilityPane != null)
            {
                databasePane.Deselect();
                utilityPane.Deselect();
            }

            _lastSetObject = null;
            InvalidateLastSetObject();

            return true;
        }

        /// <summary>
        /// The designer list is released before the content pane is asked, and either refusal stops
        /// the deselect. The logout flag goes to the content pane.
        /// </summary>
        private bool CanDeselectContent(bool logout)
        {
            if (!DelectList())
            {
                return false;
            }

            if (!contentPane.CanDeselect(logout))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Opens the modal client list designer with the native list manager. OK commits the list
        /// with Update, and any other dialog result calls Refresh.
        /// </summary>
        private void EditClientList(IList list)
        {
            IntPtr nativeList = session.Application.Callbacks.Native.GetNativeListManager();
            using (ClientListDesignerForm designer = new ClientListDesignerForm(session.Connection.Connection, session.Application.Context, nativeList))
            {
                designer.List = list;
                designer.Reload();
                if (designer.ShowDialog(session.Application.Context.MainWindow) == DialogResult.OK)
                {
                    list.Update();
                }
                else
                {
                    list.Refresh();
                }
            }
        }

        /// <summary>
        /// The factory can return null, in which case no dialog appears.
        /// </summary>
        private void EditDatalinkList(IList list)
        {
            DatalinkListDesignerForm designer = DatalinkListDesignerForm.CreateDatalinkListDesignerForm(session.Connection.Connection, list as IDataLinkList);
            if (designer != null)
            {
                using (designer)
                {
                    designer.ShowDialog(session.Application.Context.MainWindow);
                }
            }
        }

        /// <summary>
        /// Lists that are not relational lists are ignored. OK commits with Update, and any other
        /// result calls Refresh.
        /// </summary>
        private void EditRelationalList(IList list)
        {
            IRelationalList relationalList = list as IRelationalList;

            if (relationalList != null)
            {
                IntPtr nativeList = session.Application.Callbacks.Native.GetNativeListManager();

                using (RelationalListDesignerForm relDesigner = new RelationalListDesignerForm(session.Connection.Connection, session.Application.Context))
                {
                    // Use references to external dll's.
                    relDesigner.Initialize(nativeList);
                    // Update designed list.
                    relDesigner.List = relationalList;
                    relDesigner.Reload();
                    // Show dialog.
                    if (relDesigner.ShowDialog(session.Application.Context.MainWindow) == DialogResult.OK)
                    {
                        relationalList.Update();
                    }
                    else
                    {
                        relationalList.Refresh();
                    }
                }
            }
        }

        /// <summary>
        /// Walks from the report's own folder up through its parents, so folders appear nearest
        /// first. Example: report "Sales" with unique name S1 in folder "Q1" (ID 7) inside "Root"
        /// (ID 1) gives "Q1\Root\Sales", a newline, then "(7\1\S1)" and a final newline.
        /// </summary>
        private string GetReportPath(IReportBase report)
        {
            StringBuilder sbFolders = new StringBuilder();
            StringBuilder sbFolderIDs = new StringBuilder();

            IFolder folder = report.Parent;
            while (folder != null)
            {
                sbFolders.Append(folder.LocalizedName);
                sbFolders.Append("\\");
                sbFolderIDs.Append(folder.ID);
                sbFolderIDs.Append("\\");
                folder = folder.Parent;
            }

            sbFolders.Append(report.LocalizedName);
            sbFolderIDs.Append(report.UniqueName);

            return sbFolders + "\n(" + sbFolderIDs + ")\n";
        }

        private void InvalidateLastSetObject()
        {
            _lastList = null;
            _lastReportObject = null;
        }

        /// <summary>
        /// The visibility setter first loads _lastSetObject, and the given object then replaces it.
        /// An explicit Calculate runs only when AutoCalculate is off. The pane takes focus last.
        /// </summary>
        private void Preview(object prevObj)
        {
            PreviewPaneVisible = true;
            SetPreviewPaneObject(prevObj);
            if (!previewPane.AutoCalculate)
            {
                previewPane.Calculate();
            }
            previewPane.Focus();
        }

        private void SetPaneTitle(Panes pane, string title)
        {
            if (SetTitle != null)
            {
                SetTitle(this, new OVPanesSetTitleArgs(pane, title));
            }
        }

        /// <summary>
        /// Normal, AdHoc and XSLT reports count as executable. Null and every other type, such as
        /// templates, do not.
        /// </summary>
        private bool IsExecutableReport(IReportBase report)
        {
            return (report != null &&
                (report.Type == ReportType.Normal ||
                 report.Type == ReportType.AdHoc ||
                 report.Type == ReportType.XSLT));
        }
        #endregion
    }
}
