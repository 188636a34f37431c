// The host's part of the onVision main window, as the native client does it: a logged-in
// connection (here an in-memory repository with two folders), an OVSession made by
// OVApplication.CreateSession, and the OVPanes main panes in a form. It then sends a few
// main-menu commands through OVPanes, prints what they did and closes.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Torvodex.Olap.ObjectModel;
using Torvodex.onVision.Application;
using Torvodex.onVision.ObjectModel;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.CollapsiblePanels;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.ObjectModel.onVision.Engine;
using Torvodex.Reporting.Panes.Tests;
using OnVisionCatalog = Torvodex.Reporting.ObjectModel.onVision.IReportCatalog;

namespace Torvodex.onVision.Panes.Example
{
    internal static class Program
    {
        /// <summary>
        /// Records the state that UpdateCommand pushes for a menu command, so it can be printed.
        /// </summary>
        private sealed class MenuItem : IUpdateCommandHandler
        {
            /// <summary>
            /// Both flags start false and the text starts empty until UpdateCommand sets them.
            /// </summary>
            public bool Enabled, Checked;
            public string Text = "";
            public void SetEnable(bool enable) { Enabled = enable; }
            public void SetCheck(bool check) { Checked = check; }
            public void SetText(string text) { Text = text; }
        }

        /// <summary>
        /// Stub of T whose Items is the given array. With no arguments it is an empty collection.
        /// </summary>
        private static T Items<T>(params object[] items)
        {
            return RepositoryObject.Create<T>(new Dictionary<string, object> { { "Items", items } });
        }

        /// <summary>
        /// Stub folder with a new random ID and empty subfolder and report collections.
        /// </summary>
        private static IFolder Folder(string name)
        {
            return RepositoryObject.Create<IFolder>(new Dictionary<string, object>
            {
                { "Name", name }, { "ID", Guid.NewGuid() },
                { "Folders", Items<IFolderCollection>() }, { "Reports", Items<IReportCollection>() }
            });
        }

        [STAThread]
        private static void Main()
        {
            Form mainWindow = new Form { Text = "onVision", Size = new Size(900, 600) };
            IFolder finance = Folder("Finance"), marketing = Folder("Marketing");
            // The onVision report catalog stub uses single-click selection. Its Engines.Item
            // returns one empty engine context, and its FindReport finds no report for any name.
            OnVisionCatalog reporting = RepositoryObject.Create<OnVisionCatalog>(new Dictionary<string, object>
            {
                { "Settings", RepositoryObject.Create<IReportCatalogSettings>(new Dictionary<string, object> { { "ReportPaneSelectionMode", ContentOpenMode.SingleClick } }) },
                { "Engines", RepositoryObject.Create<IEngines>(new Dictionary<string, object> { { "Item", RepositoryObject.Create<IEngineContext>(new Dictionary<string, object>()) } }) },
                { "FindReport", (Func<string, IReportBase>)(name => null) }
            });
            // The application context is of onVision type with its own registry root, the main
            // window and a Designer license. It is also created with IObjectModelRoot.
            IApplicationContext context = RepositoryObject.Create<IApplicationContext>(new Dictionary<string, object>
            {
                { "ApplicationInfo", RepositoryObject.Create<IApplicationInfo>(new Dictionary<string, object> { { "Type", ApplicationType.onVision }, { "RegistryRoot", @"Software\Torvodex\onVisionExample\" } }) },
                { "Messages", RepositoryObject.Create<IApplicationMessages>(new Dictionary<string, object>()) },
                { "MainWindow", mainWindow }, { "License", LicenseMode.Designer }, { "ApplicationLog", new ApplicationLog() }
            }, typeof(IObjectModelRoot));
            // The connection's report catalog is named Company reports and holds the two folders.
            // Its OLAP subsystem has no database aliases and no lists.
            IApplicationConnection connection = RepositoryObject.Create<IApplicationConnection>(new Dictionary<string, object>
            {
                { "Parent", context },
                { "ReportCatalog", RepositoryObject.Create<IConnectionReportCatalog>(new Dictionary<string, object> { { "Name", "Company reports" }, { "Folders", Items<IFolderCollection>(finance, marketing) }, { "RealReporting", reporting } }) },
                { "OlapSubSystem", RepositoryObject.Create<IOlapSubSystem>(new Dictionary<string, object> { { "DatabaseAliases", RepositoryObject.Create<IDatabaseAliases>(new Dictionary<string, object> { { "Items", new List<IDatabaseAlias>() } }) }, { "Lists", Items<ILists>() } }) }
            }, typeof(IApplicationConnectionSubSystems));

            OVApplicationCallbacks callbacks = new OVApplicationCallbacks();
            // Initializes the callbacks with two empty stubs; the last two arguments are null.
            callbacks.Init(RepositoryObject.Create<INativeCallback>(new Dictionary<string, object>()), RepositoryObject.Create<ISpreadsheetCallbackRetriever>(new Dictionary<string, object>()), null, null);
            OVSession session = new OVApplication(context, callbacks).CreateSession(connection);

            OVPanes panes = new OVPanes(session);
            {
                // The panes must be created before ContentPane or RepositoryExplorerPaneControl
                // are used.
                panes.CreatePanes();
                panes.ContentPane.Dock = DockStyle.Fill;
                mainWindow.Controls.Add(panes.ContentPane);
                // The left panel is added after the fill pane, so WinForms docks it first, and the
                // content pane takes the remaining width.
                Panel left = new Panel { Dock = DockStyle.Left, Width = 250 };
                left.Controls.Add(panes.RepositoryExplorerPaneControl);
                mainWindow.Controls.Add(left);
                // The panes are released while the main window still holds them.
                mainWindow.FormClosed += delegate { panes.Dispose(); };
                // Runs once the window is visible, so the panes have been laid out before commands
                // are sent.
                mainWindow.Shown += delegate
                {
                    panes.LoadStartupContent(false);
                    // Selecting Finance and then Marketing leaves a previous selection for Back to
                    // return to.
                    panes.ReportPane.Select(finance);
                    panes.ReportPane.Select(marketing);
                    // Prints the folder the content pane shows after the second selection.
                    Console.WriteLine("content pane shows: " + ((IFolder)panes.ContentPane.Selection).Name);
                    MenuItem back = new MenuItem();
                    // Lets the panes push Back1's enabled state and text into the recorder.
                    panes.UpdateCommand(MainCommands.Back1, 0, back);
                    Console.WriteLine("Back1 enabled: {0} ({1})", back.Enabled, back.Text);
                    panes.HandleCommand(MainCommands.Back, 0);
                    Console.WriteLine("after Back the report pane selects: " + panes.ReportPane.SelectedFolder.Name);
                    // Prints the explorer container's AutoCollapse after the command, then sends
                    // the same command a second time.
                    panes.HandleCommand(MainCommands.AutoCollapseRE, 0);
                    Console.WriteLine("auto-collapse after AutoCollapseRE: " + ((CollapsiblePanelContainer)panes.RepositoryExplorerPaneControl).AutoCollapse);
                    panes.HandleCommand(MainCommands.AutoCollapseRE, 0);
                    // Closes the window after one second. The timer stops in its first Tick, so it
                    // closes the window only once.
                    Timer close = new Timer { Interval = 1000 };
                    close.Tick += delegate { close.Stop(); mainWindow.Close(); };
                    close.Start();
                };
                // Runs the message loop until the window closes, and FormClosed disposes the
                // panes.
                System.Windows.Forms.Application.Run(mainWindow);
            }
        }
    }
}
