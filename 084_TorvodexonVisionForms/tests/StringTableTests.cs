/*
 * Tests the string table form and the common subsystem's string collection against a MariaDB
 * database that is rebuilt before each test. CreateRepository drops and recreates the database,
 * runs the schema script from the test directory, and inserts one project with two languages and
 * the strings of texts. Connect opens that repository through Root and builds a HostConnection
 * whose COSConnection and SecuritySubSystem serve the project. The first test shows the picker,
 * reads its list view by column header and selects a string. The second looks strings up by ID,
 * adds one, and reads it back through a fresh connection.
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
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.SecurityObjectModel;

namespace Torvodex.onVision.Forms.Tests
{
    /// <summary>The string table on a repository (MariaDB) project with two languages.</summary>
    [TestFixture]
    public class StringTableTests
    {
        /// <summary>
        /// Server-level connection string with no database in it, so Execute can drop and create
        /// the test database before that database exists.
        /// </summary>
        private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
        private const string Database = "agora_torvodex_strings_test";
        /// <summary>
        /// Appends the database name to the server string; every statement after the database is
        /// created uses this one.
        /// </summary>
        private const string ConnectionString = Server + "Database=" + Database + ";";

        /// <summary>The host's connection: the repository connection, the project and its common subsystem.</summary>
        private sealed class HostConnection : IApplicationConnection, IApplicationConnectionSubSystems
        {
            public IObjectModelRoot Parent { get; set; }
            public ICOSConnection Connection { get; set; }
            public IProject Project { get; set; }
            /// <summary>
            /// The report catalog and OLAP subsystem are null on this host. Connect sets only
            /// Parent, Connection, Project and CommonSubSystem.
            /// </summary>
            public IConnectionReportCatalog ReportCatalog { get { return null; } }
            public IOlapSubSystem OlapSubSystem { get { return null; } }
            public ICommonSubSystem CommonSubSystem { get; set; }
            /// <summary>
            /// Reports a successful logout without doing anything.
            /// </summary>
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

        /// <summary>
        /// Depth-first search in Controls order that returns the first control of type T, or null
        /// if there is none.
        /// </summary>
        private static T Find<T>(Control parent) where T : Control
        {
            foreach (Control child in parent.Controls)
            {
                // A matching child is returned before any of its descendants is searched.
                T found = child as T ?? Find<T>(child);
                if (found != null)
                    return found;
            }
            return null;
        }

        /// <summary>
        /// Each entry is a string's name, its English content and its German content. The list test
        /// compares the form's rows with these triples.
        /// </summary>
        private static readonly string[][] texts = { new[] { "Title", "Sales", "Umsatz" }, new[] { "Footer", "Page", "Seite" } };

        /// <summary>The project Strings (culture en-US) with the languages English and Deutsch and the strings of texts.</summary>
        [SetUp]
        public void CreateRepository()
        {
            // Uses the server-level connection because the database may not exist yet. Dropping it
            // first means each test starts from an empty repository.
            Execute(Server, "DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database);
            // Runs the whole schema script as one command.
            Execute(ConnectionString, File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql")));
            Guid project = Guid.NewGuid(), english = Guid.NewGuid(), german = Guid.NewGuid(), type = Guid.NewGuid();
            // The project is named Strings, which is the name Connect looks it up by. Its shared
            // string culture is en-US.
            Execute(ConnectionString, "INSERT INTO Project (ID, Name, Description, UpgradeVersion, SharedStringCulture, StampStatus, StampVersion) VALUES (@p0, 'Strings', '', 0, 'en-US', 0, 1)", project);
            Execute(ConnectionString, "INSERT INTO ProjectLanguage (ID, IDProject, Name, Culture) VALUES (@p0, @p1, 'English', 'en-US')", english, project);
            Execute(ConnectionString, "INSERT INTO ProjectLanguage (ID, IDProject, Name, Culture) VALUES (@p0, @p1, 'Deutsch', 'de-DE')", german, project);
            foreach (string[] text in texts)
            {
                Guid id = Guid.NewGuid();
                // Each string is created with English as its creator language and then gets one
                // value per language.
                Execute(ConnectionString, "INSERT INTO ProjectSharedString (ID, IDProject, Name, IDCreatorLanguage, IDProjectSharedStringType) VALUES (@p0, @p1, @p2, @p3, @p4)", id, project, text[0], english, type);
                Execute(ConnectionString, "INSERT INTO ProjectSharedStringValue (ID, IDProjectSharedString, IDProjectLanguage, Content) VALUES (@p0, @p1, @p2, @p3)", Guid.NewGuid(), id, english, text[1]);
                Execute(ConnectionString, "INSERT INTO ProjectSharedStringValue (ID, IDProjectSharedString, IDProjectLanguage, Content) VALUES (@p0, @p1, @p2, @p3)", Guid.NewGuid(), id, german, text[2]);
            }
        }

        /// <summary>
        /// Builds the chain Root, then COSConnection, then SecuritySubSystem, and finally selects
        /// the Strings project. Each call makes a new Root, so a second call reads the repository
        /// afresh instead of reusing the first connection's objects.
        /// </summary>
        private static HostConnection Connect(Application application)
        {
            Root root = new Root();
            root.Connect(ConnectionString, "admin");
            HostConnection host = new HostConnection { Parent = application };
            COSConnection cos = new COSConnection(host, root);
            host.CommonSubSystem = new SecuritySubSystem(new SecurityConnection(cos), null);
            host.Connection = cos;
            host.Project = cos.Projects["Strings"];
            return host;
        }

        [Test]
        public void ListsTheProjectsStringsInItsLanguagesAndSelectsOne()
        {
            Application application = new Application();
            HostConnection host = Connect(application);
            // The project's shared string culture en-US matches the culture of the English
            // language, so English is the expected language.
            Assert.AreEqual("English", host.CommonSubSystem.Language.Service<ProjectLanguage>().Name, "the language of the project's string culture");

            using (StringTableForm form = new StringTableForm(host, StringTableMode.SelectString))
            {
                // Showing the form creates its controls before the list view is searched for.
                form.Show();
                ListView list = Find<ListView>(form);
                // The languages come in the project's order: each row is read by its column's language.
                string[] columns = list.Columns.Cast<ColumnHeader>().Select(c => c.Text).ToArray();
                // AreEquivalent ignores order, so the rows below are read by each header's index
                // rather than by position.
                CollectionAssert.AreEquivalent(new[] { "Name", "English", "Deutsch" }, columns);
                // Each item becomes [Name, English, Deutsch] texts. Sorting by name puts Footer
                // before Title, which is why the expected array is texts[1] then texts[0].
                string[][] rows = list.Items.Cast<ListViewItem>().Select(i => new[] { "Name", "English", "Deutsch" }
                    .Select(language => i.SubItems[Array.IndexOf(columns, language)].Text).ToArray()).OrderBy(r => r[0]).ToArray();
                Assert.AreEqual(new[] { texts[1], texts[0] }, rows);

                // Single throws unless exactly one row is named Title.
                list.Items.Cast<ListViewItem>().Single(i => i.Text == "Title").Selected = true;
                Assert.AreEqual("Title", ((ProjectSharedString)form.SelectedString).Name);
                // LocalizedText gives the English content, the language of the project's string
                // culture.
                Assert.AreEqual("Sales", form.SelectedString.LocalizedText);
                form.DialogResult = DialogResult.OK;
                form.Close();
                // Closing with OK while a string is selected must record no application errors.
                Assert.IsEmpty(application.Errors, "OK with a selected string closes the picker");
            }
        }

        [Test]
        public void TheStringsAreFoundByIdAndANewOneGetsItsTextInTheProjectsLanguage()
        {
            HostConnection host = Connect(new Application());
            IStrings strings = host.CommonSubSystem.Strings;
            IString title = strings.Cast<IString>().Single(x => x.Name == "Title");
            // The ID indexer returns the same instance that enumeration yields.
            Assert.AreSame(title, strings[title.ID]);
            Assert.AreEqual("Sales", title.LocalizedText);

            Guid id = strings.Add(StringType.FreeString, "Header", "Report").ID;
            // A fresh connection reads the new string from the database instead of from the first
            // connection.
            IStrings read = Connect(new Application()).CommonSubSystem.Strings;
            Assert.AreEqual("Report", read[id].LocalizedText, "checked in with its English text");
            // Three strings means the two seeded by CreateRepository plus the one just added.
            Assert.AreEqual(3, read.Cast<IString>().Count());
        }
    }
}
