/*
 * Builds an onVision session for tests without the native host. Each repository and application
 * object is made by RepositoryObject.Create from a map of member names to values. The maps are
 * nested so that the connection reaches the catalog, the OLAP subsystem, the history service and
 * the application context. The constructor wires these together, ShowPanes creates and lays out
 * the panes, and Dispose releases them before closing the window. Messages and MenuItem record
 * what the panes report, and ClearRegistry removes the settings the panes wrote under the test
 * registry root.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DWCore.Services;
using Microsoft.Win32;
using Torvodex.Common.Controls;
using Torvodex.Olap.ObjectModel;
using Torvodex.onVision.Application;
using Torvodex.onVision.ObjectModel;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.ObjectModel.onVision.Engine;
using Torvodex.Reporting.Panes.Tests;

namespace Torvodex.onVision.Panes.Tests
{
    /// <summary>The application's messages, recorded; questions are answered with Answer.</summary>
    internal sealed class Messages : IApplicationMessages
    {
        /// <summary>
        /// Each error is recorded as text: the exception-only overload records the exception's
        /// message, and the overload with both text and exception keeps only the text.
        /// </summary>
        public readonly List<string> Errors = new List<string>();
        public readonly List<string> Questions = new List<string>();
        /// <summary>
        /// Returned for every question after its formatted text is recorded; the answer is No
        /// unless a test sets it first.
        /// </summary>
        public QuestionResult Answer = QuestionResult.No;

        public IMessageStack Stack { get { return null; } }
        public bool ShowMessages { get { return false; } }
        public void ShowStack() { }
        public void Error(string text) { Errors.Add(text); }
        public void Error(string text, Exception e) { Errors.Add(text); }
        public void Error(Exception e) { Errors.Add(e.Message); }
        public void Error(string format, params object[] args) { Errors.Add(string.Format(format, args)); }
        /// <summary>
        /// Warnings and information are dropped, so tests can assert only on errors and questions.
        /// </summary>
        public void Warning(Exception e) { }
        public void Warning(string format, params object[] args) { }
        public void Information(string format, params object[] args) { }
        public QuestionResult Question(string format, params object[] args) { Questions.Add(string.Format(format, args)); return Answer; }
        public QuestionResult Question(QuestionButtons buttons, string format, params object[] args) { Questions.Add(string.Format(format, args)); return Answer; }
    }

    /// <summary>The catalog settings of the current user.</summary>
    internal sealed class CatalogSettings : IReportCatalogSettings
    {
        public bool UseClientListCache { get; set; }
        public bool SaveListsAutomatically { get; set; }
        public bool SaveReportsAutomatically { get; set; }
        public CellReferenceMode CellReferenceMode { get; set; }
        public CalculationMode CalculationMode { get; set; }
        public StartupMode StartupMode { get; set; }
        public string StartReportUName { get; set; }
        public ContentOpenMode ReportPaneSelectionMode { get; set; }
        public int DefaultReportExportType { get; set; }
        public bool EnableSplashing { get; set; }
    }

    /// <summary>
    /// What the native onVision host does before the main window shows its panes: a logged-in
    /// connection to a repository with two report folders, an onVision session of the licence
    /// given, and a main window holding the report panes on the left and the content pane.
    /// </summary>
    internal sealed class Host : IDisposable
    {
        /// <summary>
        /// Ends in a backslash; Settings trims it and appends Panes, so the pane settings land
        /// under Software\Torvodex\onVisionPanesTests\Panes.
        /// </summary>
        public const string RegistryRoot = @"Software\Torvodex\onVisionPanesTests\";

        public readonly Messages Messages = new Messages();
        /// <summary>
        /// The same object is handed to the catalog below, so a test that changes it changes what
        /// the catalog reports.
        /// </summary>
        public readonly CatalogSettings Settings = new CatalogSettings { ReportPaneSelectionMode = ContentOpenMode.SingleClick };
        public readonly Form MainWindow = new Form { Size = new Size(800, 600) };
        public readonly IFolder Finance;
        public readonly IFolder Marketing;
        public readonly OVSession Session;
        public OVPanes Panes;
        /// <summary>
        /// Backs the history service: the three history members below read and set this field, so a
        /// test can start with history off or check what the panes did.
        /// </summary>
        public bool HistoryEnabled = true;

        public Host(LicenseMode license)
        {
            Finance = Folder("Finance");
            Marketing = Folder("Marketing");
            // FindReport returns null for every name, so any report looked up by name is not
            // found; the engine context reports page 1 as its actual page.
            Torvodex.Reporting.ObjectModel.onVision.IReportCatalog realReporting = RepositoryObject.Create<Torvodex.Reporting.ObjectModel.onVision.IReportCatalog>(new Dictionary<string, object>
            {
                { "Settings", Settings },
                { "Engines", RepositoryObject.Create<IEngines>(new Dictionary<string, object>
                    {
                        { "Item", RepositoryObject.Create<IEngineContext>(new Dictionary<string, object> { { "ActualPage", new PageID(1) } }) }
                    }) },
                { "FindReport", (Func<string, IReportBase>)(name => null) }
            });
            // The catalog holds the two folders in the order Finance, Marketing.
            IConnectionReportCatalog catalog = RepositoryObject.Create<IConnectionReportCatalog>(new Dictionary<string, object>
            {
                { "Name", "Company reports" },
                { "Folders", Items<IFolderCollection>(Finance, Marketing) },
                { "RealReporting", realReporting }
            });
            IApplicationInfo info = RepositoryObject.Create<IApplicationInfo>(new Dictionary<string, object>
            {
                { "Type", ApplicationType.onVision },
                { "RegistryRoot", RegistryRoot }
            });
            IApplicationContext context = RepositoryObject.Create<IApplicationContext>(new Dictionary<string, object>
            {
                { "ApplicationInfo", info },
                { "Messages", Messages },
                { "MainWindow", MainWindow },
                { "License", license },
                { "ApplicationLog", new ApplicationLog() }
            }, typeof(IObjectModelRoot));
            IOlapSubSystem olap = RepositoryObject.Create<IOlapSubSystem>(new Dictionary<string, object>
            {
                { "DatabaseAliases", RepositoryObject.Create<IDatabaseAliases>(new Dictionary<string, object> { { "Items", new List<IDatabaseAlias>() } }) },
                { "Lists", Items<ILists>() }
            });
            IHistoryAdministration history = RepositoryObject.Create<IHistoryAdministration>(new Dictionary<string, object>
            {
                { "IsHistoryEnabled", (Func<object, bool>)(c => HistoryEnabled) },
                { "EnableHistory", (Action<object>)(c => HistoryEnabled = true) },
                { "DisableHistory", (Action<object>)(c => HistoryEnabled = false) }
            });
            // GetService answers only for the history administration type and returns null for
            // every other type.
            AlnoLix.ObjectModel.ICOSConnection repository = RepositoryObject.Create<AlnoLix.ObjectModel.ICOSConnection>(new Dictionary<string, object>
            {
                { "GetService", (Func<Type, object>)(type => type == typeof(IHistoryAdministration) ? history : null) }
            }, typeof(IServiceProvider));
            IApplicationConnection connection = RepositoryObject.Create<IApplicationConnection>(new Dictionary<string, object>
            {
                { "Parent", context },
                { "Connection", repository },
                { "ReportCatalog", catalog },
                { "OlapSubSystem", olap }
            }, typeof(IApplicationConnectionSubSystems));

            // The native bridge fills the callbacks with its session and engines.
            OVApplicationCallbacks callbacks = new OVApplicationCallbacks();
            callbacks.Init(RepositoryObject.Create<INativeCallback>(new Dictionary<string, object>()),
                RepositoryObject.Create<ISpreadsheetCallbackRetriever>(new Dictionary<string, object>()), null, null);
            // The session is created for the connection above, whose context carries this host's
            // Messages and MainWindow.
            Session = new OVApplication(context, callbacks).CreateSession(connection);
        }

        /// <summary>Creates the main window's panes and shows them as the host does.</summary>
        public OVPanes ShowPanes()
        {
            // Creates a new OVPanes on each call; the field keeps it so that Dispose can release
            // it.
            Panes = new OVPanes(Session);
            Panes.CreatePanes();
            // Adding the Fill pane before the Left panel leaves the panel further back in the
            // z-order, so the panel is docked first and the content pane fills what remains beside
            // it.
            MainWindow.Controls.Clear();
            Panes.ContentPane.Dock = DockStyle.Fill;
            MainWindow.Controls.Add(Panes.ContentPane);
            Panel left = new Panel { Dock = DockStyle.Left, Width = 250 };
            left.Controls.Add(Panes.RepositoryExplorerPaneControl);
            MainWindow.Controls.Add(left);
            MainWindow.Show();
            // Startup content is loaded only after the window is shown. DoEvents then handles the
            // window messages that showing and loading queued, before tests look at the panes.
            Panes.LoadStartupContent(false);
            System.Windows.Forms.Application.DoEvents();
            return Panes;
        }

        public static void ClearRegistry()
        {
            // Deletes the whole tree under the root; false means no exception is thrown when it
            // does not exist.
            Registry.CurrentUser.DeleteSubKeyTree(RegistryRoot.TrimEnd('\\'), false);
        }

        private static IFolder Folder(string name)
        {
            // A fresh Guid keeps the two folders distinct; each folder starts with no subfolders
            // and no reports.
            return RepositoryObject.Create<IFolder>(new Dictionary<string, object>
            {
                { "Name", name },
                { "ID", Guid.NewGuid() },
                { "Folders", Items<IFolderCollection>() },
                { "Reports", Items<IReportCollection>() }
            });
        }

        private static T Items<T>(params object[] items)
        {
            // The arguments become the Items member as an array; with none given, the collection
            // is empty.
            return RepositoryObject.Create<T>(new Dictionary<string, object> { { "Items", items } });
        }

        public void Dispose()
        {
            // The panes are disposed while the window still exists; the window is then closed and
            // released.
            if (Panes != null)
            {
                Panes.Dispose();
            }
            MainWindow.Close();
            MainWindow.Dispose();
        }
    }

    /// <summary>The host's menu item: the state UpdateCommand sets.</summary>
    internal sealed class MenuItem : IUpdateCommandHandler
    {
        public bool Enabled;
        public bool Checked;
        public string Text;

        public void SetEnable(bool enable) { Enabled = enable; }
        public void SetCheck(bool check) { Checked = check; }
        public void SetText(string text) { Text = text; }

        public static MenuItem Update(OVPanes panes, MainCommands command)
        {
            // Uses a fresh item each time, so a member that UpdateCommand never sets stays false
            // or null.
            MenuItem item = new MenuItem();
            panes.UpdateCommand(command, 0, item);
            return item;
        }
    }
}
