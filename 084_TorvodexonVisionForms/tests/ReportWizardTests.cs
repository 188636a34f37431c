/*
 * Runs the report wizard end to end against a MySQL-compatible database. The test recreates the
 * schema and inserts a project, an onVision report catalog, a plain folder, and a template folder
 * holding one template. It then connects through the repository object model and finishes the
 * wizard. The new report is checked in memory and, through a second connection, in the stored
 * data. Execute writes the rows, Connect builds the host connection the wizard needs, and Folder
 * and Find locate folders and controls by name and type.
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
using Torvodex.onVision.Application;
using Torvodex.onVision.Forms.ReportWizard;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.SecurityObjectModel;

namespace Torvodex.onVision.Forms.Tests
{
    /// <summary>The report wizard on a repository (MariaDB): the folder Finance and the template folder Templates (template Monthly).</summary>
    [TestFixture]
    public class ReportWizardTests
    {
        /// <summary>
        /// Server names no database, so the DROP and CREATE can run before the test database
        /// exists; ConnectionString adds that database.
        /// </summary>
        private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
        private const string Database = "agora_torvodex_wizard_test";
        private const string ConnectionString = Server + "Database=" + Database + ";";
        /// <summary>
        /// The folder type ID that both inserted folders share.
        /// </summary>
        private static readonly Guid Standard = ExtenderEReportingFolderType.Id(EReportingFolderType.StandardFolder);

        /// <summary>The host's connection: the repository connection and the project's report catalog.</summary>
        private sealed class HostConnection : IApplicationConnection, IApplicationConnectionSubSystems
        {
            /// <summary>
            /// The members are settable so that Connect can fill the connection in stages; the OLAP
            /// and common subsystems are absent.
            /// </summary>
            public IObjectModelRoot Parent { get; set; }
            public ICOSConnection Connection { get; set; }
            public IProject Project { get; set; }
            public IConnectionReportCatalog ReportCatalog { get; set; }
            public IOlapSubSystem OlapSubSystem { get { return null; } }
            public ICommonSubSystem CommonSubSystem { get { return null; } }
            public bool LogOut() { return true; }
        }

        private static void Execute(string connectionString, string sql, params object[] values)
        {
            // Each call opens its own connection, which is closed on return, so statement batches
            // do not share a session.
            using (MySqlConnection c = new MySqlConnection(connectionString))
            {
                c.Open();
                MySqlCommand cmd = new MySqlCommand(sql, c);
                for (int i = 0; i < values.Length; i++)
                    cmd.Parameters.AddWithValue("@p" + i, values[i] is Guid ? values[i].ToString().ToUpper() : values[i]);
                cmd.ExecuteNonQuery();
            }
        }

        private static HostConnection Connect(Application application)
        {
            Root root = new Root();
            // Logs in to the test database as admin before the object model is built on that root.
            root.Connect(ConnectionString, "admin");
            HostConnection host = new HostConnection { Parent = application };
            COSConnection cos = new COSConnection(host, root);
            new SecuritySubSystem(new SecurityConnection(cos), null);
            host.Connection = cos;
            // "Wizard" and "Company reports" match the rows the test inserts. The casts depend on
            // the repository classes behind these interfaces.
            host.Project = cos.Projects["Wizard"];
            host.ReportCatalog = (IConnectionReportCatalog)((IReportCatalogCollection)((AlnoLix.Tree.Project)host.Project).Reportings)["Company reports"];
            return host;
        }

        private static IFolder Folder(IApplicationConnection connection, string name)
        {
            // Single throws unless exactly one folder has the name, so a missing or duplicated
            // folder fails the test.
            return connection.ReportCatalog.Folders.Cast<IFolder>().Single(f => f.Name == name);
        }

        private static T Find<T>(Control parent) where T : Control
        {
            foreach (Control child in parent.Controls)
            {
                // Each child is checked before its descendants, and the first match in depth-first
                // order is returned.
                T found = child as T ?? Find<T>(child);
                if (found != null)
                    return found;
            }
            return null;
        }

        [Test]
        public void FinishMakesAReportFromTheChosenTemplateInTheFolder()
        {
            // Dropping and recreating the database means every run starts from the schema file
            // alone.
            Execute(Server, "DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database);
            // The schema script is read from the test output directory.
            Execute(ConnectionString, File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql")));
            Guid project = Guid.NewGuid(), catalog = Guid.NewGuid(), finance = Guid.NewGuid(), templates = Guid.NewGuid(), type = Guid.NewGuid();
            Execute(ConnectionString, "INSERT INTO Project (ID, Name, Description, UpgradeVersion, StampStatus, StampVersion) VALUES (@p0, 'Wizard', '', 0, 0, 1)", project);
            Execute(ConnectionString, "INSERT INTO Reporting (ID, IDProject, Name, Type) VALUES (@p0, @p1, 'Company reports', @p2)", catalog, project, ExtenderEReportingType.Id(EReportingType.OnVision));
            // Parameters @p0 to @p3 are the Finance ID, the catalog ID, the Templates ID and the
            // standard folder type. Only Templates has IsTemplate set.
            Execute(ConnectionString, "INSERT INTO ReportingFolder (ID, IDReporting, Name, ChildOrder, IsTemplate, IDReportingFolderType) VALUES (@p0, @p1, 'Finance', 1, 0, @p3), (@p2, @p1, 'Templates', 2, 1, @p3)", finance, catalog, templates, Standard);
            // The template's report type is a fresh ID that no other row refers to.
            Execute(ConnectionString, "INSERT INTO ReportingReport (ID, IDReportingParentFolder, Name, IDReportingReportType) VALUES (@p0, @p1, 'Monthly', @p2)", Guid.NewGuid(), templates, type);

            Application application = new Application();
            HostConnection host = Connect(application);
            // The application is built without callbacks, so this session has none through which
            // to reach a host.
            OVSession session = new OVApplication(application, null).CreateSession(host);
            ReportWizardInfo info = new ReportWizardInfo(session, default(Torvodex.Reporting.Base.EngineContextID), false);
            info.Folder = Folder(host, "Finance");
            info.PreselectionPurpose = true;
            using (ReportWizard.ReportWizard wizard = new ReportWizard.ReportWizard(info, false))
            {
                wizard.Show();
                // The page preselects the folder; the user picks the template.
                Find<Torvodex.Reporting.Controls.ReportBrowser>(wizard).SelectItem(Folder(host, "Templates").Reports.Cast<IReportBase>().Single());
                // Finish is found by its caption among the wizard's own top-level buttons.
                wizard.Controls.OfType<Button>().Single(b => b.Text == "Finish").PerformClick();

                Assert.AreEqual(DialogResult.OK, wizard.DialogResult);
                Assert.AreEqual("Monthly", info.Template.Name, "the page chose the first template");
                // The wizard leaves the report it created in its Tag. The final assertion opens a
                // second connection to show that the report was stored in the database and not
                // only in memory.
                IReportBase report = (IReportBase)wizard.Tag;
                Assert.AreEqual("Monthly", report.Name);
                Assert.AreEqual("Finance", report.Parent.Name, "the report lies in the chosen folder, as the report pane selects it");
                Assert.AreEqual(Torvodex.Reporting.ObjectModel.ReportType.Report, report.Type);
            }
            // Checked in: another connection finds it in the repository.
            Assert.AreEqual(new[] { "Monthly" }, Folder(Connect(application), "Finance").Reports.Cast<IReportBase>().Select(r => r.Name).ToArray());
        }
    }
}
