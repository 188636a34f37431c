/*
 * Tests the report browser control against a real repository database. A one-time setup drops and
 * recreates the database, runs a schema script from the test directory and inserts one project
 * with one catalog. The catalog gets a standard folder and a template folder, each holding one
 * report. The setup then connects the object model and keeps that connection in a field shared by
 * every test. Each test sets the browser's structure modes, reloads it and selects reports found
 * through Report. It checks which of them the browser accepts as active.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using MySqlConnector;
using NUnit.Framework;
using Torvodex.Common.ObjectModel;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.SecurityObjectModel;

namespace Torvodex.Reporting.Forms.Tests
{
    /// <summary>
    /// The report browser on a repository database agora_torvodex_forms_test on the local MariaDB
    /// (127.0.0.1:3306, agora/agora): a catalog with the folder Finance (report Sales) and the
    /// template folder Templates (template Monthly).
    /// </summary>
    [TestFixture]
    public class ReportBrowserTests
    {
        /// <summary>
        /// Has no database name, so the drop and create statements can run before the test database
        /// exists.
        /// </summary>
        private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
        private const string Database = "agora_torvodex_forms_test";
        private const string ConnectionString = Server + "Database=" + Database + ";";
        /// <summary>
        /// The folder type ID for standard folders, used for both the Finance and the Templates
        /// rows.
        /// </summary>
        private static readonly Guid Standard = ExtenderEReportingFolderType.Id(EReportingFolderType.StandardFolder);

        /// <summary>The host's connection: the repository connection and the project's report catalog.</summary>
        private sealed class HostConnection : IApplicationConnection, IApplicationConnectionSubSystems
        {
            public ICOSConnection Connection { get; set; }
            public IProject Project { get; set; }
            public IConnectionReportCatalog ReportCatalog { get; set; }
            public IObjectModelRoot Parent { get { return null; } }
            public IOlapSubSystem OlapSubSystem { get { return null; } }
            public ICommonSubSystem CommonSubSystem { get { return null; } }
            public bool LogOut() { return true; }
        }

        private static void Execute(string connectionString, string sql, params object[] values)
        {
            using (MySqlConnection c = new MySqlConnection(connectionString))
            {
                c.Open();
                MySqlCommand cmd = new MySqlCommand(sql, c);
                for (int i = 0; i < values.Length; i++)
                    cmd.Parameters.AddWithValue("@p" + i, values[i] is Guid ? values[i].ToString().ToUpper() : values[i]);
                cmd.ExecuteNonQuery();
            }
        }

        private HostConnection connection;

        [OneTimeSetUp]
        public void CreateRepository()
        {
            // Sends two statements in one command, so any database left by an earlier run is
            // removed before it is created again.
            Execute(Server, "DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database);
            // Creates the repository tables from the schema script copied next to the test
            // assembly.
            Execute(ConnectionString, File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql")));
            Guid project = Guid.NewGuid(), catalog = Guid.NewGuid(), finance = Guid.NewGuid(), templates = Guid.NewGuid();
            Execute(ConnectionString, "INSERT INTO Project (ID, Name, Description, UpgradeVersion, StampStatus, StampVersion) VALUES (@p0, 'Forms', '', 0, 0, 1)", project);
            Execute(ConnectionString, "INSERT INTO Reporting (ID, IDProject, Name, Type) VALUES (@p0, @p1, 'Company reports', @p2)", catalog, project, ExtenderEReportingType.Id(EReportingType.OnVision));
            // IsTemplate is what separates the two folders: Finance holds plain reports and
            // Templates holds templates.
            Execute(ConnectionString, "INSERT INTO ReportingFolder (ID, IDReporting, Name, ChildOrder, IsTemplate, IDReportingFolderType) VALUES (@p0, @p1, 'Finance', 1, 0, @p3), (@p2, @p1, 'Templates', 2, 1, @p3)", finance, catalog, templates, Standard);
            // Both reports reuse @p4, a single new GUID, as their report type ID.
            Execute(ConnectionString, "INSERT INTO ReportingReport (ID, IDReportingParentFolder, Name, IDReportingReportType) VALUES (@p0, @p1, 'Sales', @p4), (@p2, @p3, 'Monthly', @p4)", Guid.NewGuid(), finance, Guid.NewGuid(), templates, Guid.NewGuid());

            Root root = new Root();
            // Connects the object model root to the freshly filled database as admin.
            root.Connect(ConnectionString, "admin");
            connection = new HostConnection();
            COSConnection cos = new COSConnection(connection, root);
            new SecuritySubSystem(new SecurityConnection(cos), null);
            connection.Connection = cos;
            connection.Project = cos.Projects["Forms"];
            // The catalog is looked up by the name inserted above. The casts fail if the project's
            // Reportings collection is not of those types.
            connection.ReportCatalog = (IConnectionReportCatalog)((IReportCatalogCollection)((Project)connection.Project).Reportings)["Company reports"];
        }

        /// <summary>
        /// Finds a report through the catalog's own folders rather than through the browser. Single
        /// throws unless exactly one folder and exactly one report match.
        /// </summary>
        private IReport Report(string folder, string name)
        {
            IFolder f = connection.ReportCatalog.Folders.Cast<IFolder>().Single(x => x.Name == folder);
            return f.Reports.Cast<IReport>().Single(r => r.Name == name);
        }

        [Test]
        public void ASingleReportBrowserListsReportsAndSelectsTheChosenOne()
        {
            using (ReportBrowser browser = new ReportBrowser { ApplicationConnection = connection })
            {
                browser.Document.StructureMode = ReportingStructureMode.Report;
                browser.Document.SelectionStructureMode = ReportingStructureMode.SingleReport;
                // Reload must follow the mode changes, because it rebuilds the list from the
                // current modes.
                browser.Reload(false);
                IReport sales = Report("Finance", "Sales");
                browser.SelectItem(sales);
                Assert.AreSame(sales, browser.ActiveReport, "the start report can be chosen");

                browser.SelectItem(Report("Templates", "Monthly"));
                // Selecting a report that is not listed clears ActiveReport instead of keeping the
                // previous selection.
                Assert.IsNull(browser.ActiveReport, "a template is no report: it is not listed");
            }
        }

        [Test]
        public void ATemplateBrowserListsAndSelectsOnlyTemplates()
        {
            using (ReportBrowser browser = new ReportBrowser { ApplicationConnection = connection })
            {
                // The flags combine, so this browser shows templates together with personal and
                // project folders.
                browser.Document.StructureMode = ReportingStructureMode.ReportTemplates
                    | ReportingStructureMode.PersonalFolder | ReportingStructureMode.ProjectFolder;
                browser.Reload(false);
                // Picks the first item of the template kind. The catalog has exactly one template,
                // so that is Monthly, and the selection holds one report.
                browser.SelectFirstItem(ReportingStructureMode.ReportTemplates);
                Assert.AreEqual("Monthly", browser.ActiveReport.Name);
                Assert.AreEqual(1, browser.SelectedReports.Count);

                browser.SelectItem(Report("Finance", "Sales"));
                // In template mode, selecting the plain report Sales leaves no active report.
                Assert.IsNull(browser.ActiveReport, "a plain report is not listed for a template");
            }
        }
    }
}
