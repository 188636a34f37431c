/*
 * Exercises OVPanes through a Host built in Designer or Viewer license mode. Command state is read
 * with MenuItem.Update, and commands are issued with HandleCommand(command, 0). The tests cover
 * Back/Next history, the open mode of the report pane, auto-collapse persistence, viewer
 * restrictions, the settings dialog and the view modes. Each test stores its host in the field, so
 * TearDown disposes it even when an assertion fails. SetUp first clears the stored settings.
 */
using System.Windows.Forms;
using NUnit.Framework;
using Torvodex.Reporting.CollapsiblePanels;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.Panes.Tests
{
    [TestFixture]
    public class OVPanesTests
    {
        /// <summary>
        /// Shared between each test and TearDown; a test must assign this field rather than a
        /// local, or its host is never disposed.
        /// </summary>
        private Host host;

        [SetUp]
        public void ClearPaneSettings()
        {
            // Runs before every test, so settings persisted by one test do not reach the next,
            // such as the auto-collapse layout saved on dispose in the test at 73.
            Host.ClearRegistry();
        }

        [TearDown]
        public void CloseHost()
        {
            if (host != null)
            {
                host.Dispose();
                // Clearing the field lets CloseHost run mid-test (see 108) and again in TearDown
                // without disposing the same host twice.
                host = null;
            }
        }

        [Test]
        public void BackAndNextReopenTheFoldersTheContentPaneShowed()
        {
            host = new Host(LicenseMode.Designer);
            OVPanes panes = host.ShowPanes();
            MenuItem back = MenuItem.Update(panes, MainCommands.Back);
            // The start-up selection is not a history entry, so Back starts disabled.
            Assert.IsFalse(back.Enabled, "nothing was opened before the start-up selection");

            Assert.IsTrue(panes.ReportPane.Select(host.Finance));
            Assert.AreSame(host.Finance, panes.ContentPane.Selection, "a single click opens the folder");
            Assert.IsTrue(panes.ReportPane.Select(host.Marketing));
            Assert.AreSame(host.Marketing, panes.ContentPane.Selection);

            // After opening Finance, then Marketing, the history behind the current folder holds
            // Finance, so the first Back entry reads "Finance".
            MenuItem back1 = MenuItem.Update(panes, MainCommands.Back1);
            Assert.IsTrue(back1.Enabled);
            Assert.AreEqual("Finance", back1.Text, "the first Back entry names the previous folder");

            // Trace with history [Finance, Marketing] and Marketing current: Back moves to Finance
            // and enables Next. Next returns to Marketing and disables itself, since nothing lies
            // after it.
            panes.HandleCommand(MainCommands.Back, 0);
            Assert.AreSame(host.Finance, panes.ReportPane.SelectedFolder, "Back selects the previous folder in the report pane");
            Assert.AreSame(host.Finance, panes.ContentPane.Selection);
            Assert.IsTrue(MenuItem.Update(panes, MainCommands.Next).Enabled);

            panes.HandleCommand(MainCommands.Next, 0);
            Assert.AreSame(host.Marketing, panes.ReportPane.SelectedFolder);
            Assert.AreSame(host.Marketing, panes.ContentPane.Selection);
            Assert.IsFalse(MenuItem.Update(panes, MainCommands.Next).Enabled, "Next ends at the last opened folder");
            CollectionAssert.IsEmpty(host.Messages.Errors);
        }

        [Test]
        public void DoubleClickModeLeavesTheContentUntilTheObjectIsOpened()
        {
            host = new Host(LicenseMode.Designer);
            // Set before ShowPanes, so the panes are built in double-click mode.
            host.Settings.ReportPaneSelectionMode = Torvodex.Reporting.ObjectModel.onVision.ContentOpenMode.DoubleClick;
            OVPanes panes = host.ShowPanes();
            object before = panes.ContentPane.Selection;

            Assert.IsTrue(panes.ReportPane.Select(host.Finance));
            Assert.AreSame(host.Finance, panes.ReportPane.SelectedFolder);
            // Compared with the snapshot taken at 65, not with null, because the start-up state
            // may already hold a selection.
            Assert.AreSame(before, panes.ContentPane.Selection, "a selection alone opens nothing in double-click mode");
            Assert.IsFalse(MenuItem.Update(panes, MainCommands.Back).Enabled);
        }

        [Test]
        public void AutoCollapseCommandTogglesTheReportPanesAndIsKeptForTheNextSession()
        {
            host = new Host(LicenseMode.Designer);
            OVPanes panes = host.ShowPanes();
            // The test relies on the repository explorer control being a
            // CollapsiblePanelContainer.
            CollapsiblePanelContainer container = (CollapsiblePanelContainer)panes.RepositoryExplorerPaneControl;
            Assert.IsTrue(container.AutoCollapse);
            Assert.IsTrue(MenuItem.Update(panes, MainCommands.AutoCollapseRE).Checked);

            panes.HandleCommand(MainCommands.AutoCollapseRE, 0);
            Assert.IsFalse(container.AutoCollapse);
            Assert.IsFalse(MenuItem.Update(panes, MainCommands.AutoCollapseRE).Checked);
            // Toggling auto-collapse keeps all three designer panes.
            Assert.AreEqual(3, container.Controls.Count, "report, database and utility panes");

            // Disposing and clearing host.Panes ends the session; the next ShowPanes result is
            // checked for the saved layout.
            panes.Dispose();
            host.Panes = null;
            OVPanes next = host.ShowPanes();
            Assert.IsFalse(((CollapsiblePanelContainer)next.RepositoryExplorerPaneControl).AutoCollapse, "the layout is saved on dispose and restored");
        }

        [Test]
        public void ViewerGetsOnlyTheReportPaneAndNoDesignerCommands()
        {
            host = new Host(LicenseMode.Viewer);
            OVPanes panes = host.ShowPanes();
            CollapsiblePanelContainer container = (CollapsiblePanelContainer)panes.RepositoryExplorerPaneControl;
            // Viewer mode gets one pane, against three in designer mode (see 85).
            Assert.AreEqual(1, container.Controls.Count);
            Assert.IsNull(panes.ListDesignerPaneControl);
            Assert.IsFalse(panes.ListDesignerVisible);
            foreach (MainCommands command in new[] { MainCommands.StringTable, MainCommands.ReportWizard, MainCommands.ExportContent, MainCommands.ShowQuickView })
            {
                Assert.IsFalse(MenuItem.Update(panes, command).Enabled, command.ToString());
            }
            Assert.IsTrue(MenuItem.Update(panes, MainCommands.Settings).Enabled);

            // Disposes the viewer host before the field is replaced; TearDown later disposes the
            // designer host.
            CloseHost();
            host = new Host(LicenseMode.Designer);
            panes = host.ShowPanes();
            Assert.IsTrue(MenuItem.Update(panes, MainCommands.StringTable).Enabled);
            Assert.IsTrue(MenuItem.Update(panes, MainCommands.ReportWizard).Enabled);
        }

        [Test]
        public void SettingsCommandOpensTheOptionsWhereTheReportPaneOpenModeIsSet()
        {
            host = new Host(LicenseMode.Designer);
            OVPanes panes = host.ShowPanes();
            // The WinForms timer ticks on the UI thread every 200 ms while HandleCommand at 146
            // has the options form open. It finds the SettingsForm, reads and flips the page's
            // setting, then clicks OK.
            Timer answer = new Timer { Interval = 200 };
            string seen = null;
            answer.Tick += delegate
            {
                foreach (Form open in System.Windows.Forms.Application.OpenForms)
                {
                    Torvodex.onVision.Forms.Settings.SettingsForm options = open as Torvodex.onVision.Forms.Settings.SettingsForm;
                    if (options == null)
                    {
                        continue;
                    }
                    // Stopped first, so a later tick does not act on the same form again.
                    answer.Stop();
                    Torvodex.onVision.Forms.Settings.ReportPaneControl page = (Torvodex.onVision.Forms.Settings.ReportPaneControl)options.Page(typeof(Torvodex.onVision.Forms.Settings.ReportPaneControl));
                    // Recorded before the change, so the assertion at 149 sees the value the page
                    // was opened with.
                    seen = page.OpenWithSingleClick ? "single" : "double";
                    page.OpenWithSingleClick = false;
                    // Only direct children of the form are searched, and the OK button is matched
                    // by its text.
                    foreach (Control control in options.Controls)
                    {
                        if (control is Button && control.Text == "OK")
                        {
                            ((Button)control).PerformClick();
                        }
                    }
                    return;
                }
            };
            answer.Start();
            panes.HandleCommand(MainCommands.Settings, 0);
            // Stops the timer even if the options form never appeared.
            answer.Stop();

            Assert.AreEqual("single", seen, "the page shows the catalog's setting");
            Assert.AreEqual(Torvodex.Reporting.ObjectModel.onVision.ContentOpenMode.DoubleClick, host.Settings.ReportPaneSelectionMode, "OK stores the page's setting");
            Assert.IsTrue(panes.ReportPane.Select(host.Finance));
            // After OK stored DoubleClick, selecting Finance no longer replaces the content
            // selection.
            Assert.AreNotSame(host.Finance, panes.ContentPane.Selection, "a selection no longer opens the folder");
            CollectionAssert.IsEmpty(host.Messages.Errors);
        }

        [Test]
        public void ViewsOtherThanTheReportViewNeedAnOpenReport()
        {
            host = new Host(LicenseMode.Designer);
            OVPanes panes = host.ShowPanes();
            // No report is open, so asking for the definition view leaves Mode at ReportView.
            panes.HandleCommand(MainCommands.ShowDefinitionView, 0);
            Assert.AreEqual(ViewMode.ReportView, panes.Mode, "without an open report the content pane stays in the report view");
            Assert.IsTrue(MenuItem.Update(panes, MainCommands.ShowReportView).Checked);
            Assert.IsFalse(MenuItem.Update(panes, MainCommands.FormulaWizard).Enabled);
            Assert.IsFalse(MenuItem.Update(panes, MainCommands.DefineFixRange).Enabled);
        }
    }
}
