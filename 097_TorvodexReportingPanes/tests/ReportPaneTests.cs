/*
 * Integration tests of the report pane against a MySQL database. The schema is created once per
 * fixture, and before each test a fresh project gets a catalog with a Finance folder holding a
 * Plans sub folder and a Sales report. A stub connection class supplies the repository connection
 * and the catalog the pane reads. Login and logout are simulated by raising the context's LoggedIn
 * and LoggingOut events through RepositoryObject. The tests check that login fills and opens the
 * catalog, that folders fill only when opened, that a double click sends OpenReport, and that only
 * an uncancelled logout empties the tree, which the next login reads again.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NUnit.Framework;
using System.IO;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using MySqlConnector;
using Torvodex.Common.ObjectModel;
using Torvodex.ListControls;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.SecurityObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.Panes.ReportPane;

namespace Torvodex.Reporting.Panes.Tests
{
	[TestFixture]
	public class ReportPaneTests
	{
		/// <summary>
		/// The server part names no database, so it can drop and create the test database;
		/// ConnectionString adds that database's name.
		/// </summary>
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
		private const string Database = "agora_torvodex_panes_test";
		private const string ConnectionString = Server + "Database=" + Database + ";";

		/// <summary>
		/// The folder type ID given to every folder row the tests insert.
		/// </summary>
		private static readonly Guid Standard = ExtenderEReportingFolderType.Id(EReportingFolderType.StandardFolder);
		/// <summary>
		/// CreateRepository sets these again before each test.
		/// </summary>
		private Guid catalogID, financeID;
		private IReport sales;
		private IFolder finance;
		private IConnectionReportCatalog catalog;
		private IApplicationConnection connection;

		/// <summary>The host's connection: the repository connection and the project's report catalog.</summary>
		private sealed class HostConnection : IApplicationConnection, IApplicationConnectionSubSystems
		{
			/// <summary>
			/// Settable so CreateRepository can fill them in after building the objects that need
			/// the host.
			/// </summary>
			public ICOSConnection Connection { get; set; }
			public IProject Project { get; set; }
			public IConnectionReportCatalog ReportCatalog { get; set; }
			/// <summary>
			/// No parent and no OLAP or common subsystem is offered; the tests use only the
			/// connection, the project and the catalog.
			/// </summary>
			public IObjectModelRoot Parent { get { return null; } }
			public IOlapSubSystem OlapSubSystem { get { return null; } }
			public ICommonSubSystem CommonSubSystem { get { return null; } }
			/// <summary>
			/// Logout always succeeds on this stub.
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

		[OneTimeSetUp]
		public void CreateDatabase()
		{
			// Drops and recreates the database through the server-only string, since the database
			// may not exist yet, then runs the schema script from the test directory against it.
			Execute(Server, "DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database);
			Execute(ConnectionString, File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql")));
		}

		/// <summary>A project with the catalog "Company reports": Finance (holding Plans and the report Sales) and the report Sales.</summary>
		[SetUp]
		public void CreateRepository()
		{
			// A unique project name keeps each test's project apart in the shared database;
			// cos.Projects[name] finds it by that name below.
			string name = "Panes " + Guid.NewGuid();
			Guid project = Guid.NewGuid(), plans = Guid.NewGuid();
			catalogID = Guid.NewGuid();
			financeID = Guid.NewGuid();
			Execute(ConnectionString, "INSERT INTO Project (ID, Name, Description, UpgradeVersion, StampStatus, StampVersion) VALUES (@p0, @p1, '', 0, 0, 1)", project, name);
			Execute(ConnectionString, "INSERT INTO Reporting (ID, IDProject, Name, Type) VALUES (@p0, @p1, 'Company reports', @p2)", catalogID, project, ExtenderEReportingType.Id(EReportingType.OnVision));
			Execute(ConnectionString, "INSERT INTO ReportingFolder (ID, IDReporting, Name, ChildOrder, IDReportingFolderType) VALUES (@p0, @p1, 'Finance', 1, @p2)", financeID, catalogID, Standard);
			// Plans names Finance as its parent folder, so Finance is the catalog's only top-level
			// folder.
			Execute(ConnectionString, "INSERT INTO ReportingFolder (ID, IDReporting, IDReportingParentFolder, Name, ChildOrder, IDReportingFolderType) VALUES (@p0, @p1, @p2, 'Plans', 1, @p3)", plans, catalogID, financeID, Standard);
			Execute(ConnectionString, "INSERT INTO ReportingReport (ID, IDReportingParentFolder, Name, IDReportingReportType) VALUES (@p0, @p1, 'Sales', @p2)", Guid.NewGuid(), financeID, Guid.NewGuid());

			Root root = new Root();
			root.Connect(ConnectionString, "admin");
			HostConnection host = new HostConnection();
			COSConnection cos = new COSConnection(host, root);
			new SecuritySubSystem(new SecurityConnection(cos), null);
			host.Connection = cos;
			host.Project = cos.Projects[name];
			// Looks the catalog up by name among the project's reportings.
			host.ReportCatalog = (IConnectionReportCatalog)((IReportCatalogCollection)((Project)host.Project).Reportings)["Company reports"];
			connection = host;
			catalog = host.ReportCatalog;
			// Single throws unless there is exactly one top-level folder and exactly one report in
			// Finance, which checks the rows inserted above.
			finance = catalog.Folders.Cast<IFolder>().Single();
			sales = finance.Reports.Cast<IReport>().Single();
		}

		private static IApplicationContext NewContext()
		{
			// A context built from an empty property dictionary; the helpers below raise its
			// events.
			return RepositoryObject.Create<IApplicationContext>(new Dictionary<string, object>());
		}

		private static void LogIn(IApplicationContext context, IApplicationConnection connection)
		{
			RepositoryObject.Raise(context, "LoggedIn", context, new LoggedInOutEventArgs(connection));
		}

		/// <summary>The main window asks the panes; true where the logout goes on.</summary>
		private static bool LogOut(IApplicationContext context, IApplicationConnection connection, bool cancelledElsewhere)
		{
			// Cancel starts true when another listener is taken to have refused; the logout goes
			// on only if Cancel is false after the event.
			LoggingInOutEventArgs e = new LoggingInOutEventArgs(connection) { Cancel = cancelledElsewhere };
			RepositoryObject.Raise(context, "LoggingOut", context, e);
			return !e.Cancel;
		}

		private static string[] Texts(ITreeNode node)
		{
			// The texts of the node's direct children in order, e.g. "Plans" and "Sales" for the
			// opened Finance node.
			return Enumerable.Range(0, node.ChildCount).Select(i => node[i].Text).ToArray();
		}

		[Test]
		public void LoginFillsTheTreeAndTheUserOpensAReport()
		{
			IApplicationContext context = NewContext();
			using (Form form = new Form { Size = new Size(300, 400) })
			{
				ReportPane.ReportPane pane = new ReportPane.ReportPane(context);
				pane.PaneView.Dock = DockStyle.Fill;
				form.Controls.Add(pane.PaneView);
				form.Show();

				// After login the first root node is the catalog, opened with its one folder.
				LogIn(context, connection);
				ITreeNode root = pane.PaneView.UsedDocument.RootNode[0];
				Assert.AreEqual("Company reports", root.Text);
				Assert.IsTrue(root.Opened, "the catalog opens on login");
				Assert.AreEqual(new[] { "Finance" }, Texts(root));

				pane.SelectRoot(true);
				Assert.AreEqual(ReportPaneObjectType.ReportCatalog, pane.SelectedObjectType);
				Assert.AreSame(catalog, pane.SelectedReportCatalog);

				Assert.IsTrue(pane.Select(finance));
				Assert.AreSame(finance, pane.SelectedFolder);
				Assert.IsNull(pane.SelectedReport);
				Assert.IsFalse(pane.Select(sales), "the report is not shown before its folder opens");

				ITreeNode financeNode = root[0];
				// Opening the node is expected to fill it, through the view's BranchOpening
				// handler, with its sub folder and then its report.
				financeNode.Opened = true;
				Assert.AreEqual(new[] { "Plans", "Sales" }, Texts(financeNode));
				Assert.IsTrue(financeNode[0].IsParent, "a sub folder can be opened");
				Assert.IsFalse(financeNode[1].IsParent, "a report has no branch");

				Assert.IsTrue(pane.Select(sales));
				Assert.AreEqual(ReportPaneObjectType.Report, pane.SelectedObjectType);
				Assert.AreSame(sales, pane.SelectedReport);
				form.Refresh();

				// A double click opens the report: with no subscriber the pane takes it, a subscriber is told.
				MethodInfo doubleClick = typeof(Control).GetMethod("OnDoubleClick", BindingFlags.Instance | BindingFlags.NonPublic);
				doubleClick.Invoke(pane.PaneView, new object[] { EventArgs.Empty });
				ReportPaneCommandEventArgs opened = null;
				pane.reportCommand += (sender, e) => opened = e;
				// Called again after subscribing, so the handler records the command with the
				// selected report.
				doubleClick.Invoke(pane.PaneView, new object[] { EventArgs.Empty });
				Assert.AreEqual(ReportPaneCommands.OpenReport, opened.Command);
				Assert.AreSame(sales, opened.Data);
			}
		}

		[Test]
		public void LogoutEmptiesTheTreeUnlessCancelled()
		{
			IApplicationContext context = NewContext();
			ReportPane.ReportPane pane = new ReportPane.ReportPane(context);
			LogIn(context, connection);
			ITreeNode root = pane.PaneView.UsedDocument.RootNode[0];

			// A logout already cancelled elsewhere stays cancelled and keeps the tree as it is.
			Assert.IsFalse(LogOut(context, connection, true));
			Assert.AreEqual(1, root.ChildCount, "a cancelled logout keeps the tree");
			// Adds a second top-level folder straight to the database after login, so the tree
			// cannot have read it.
			Execute(ConnectionString, "INSERT INTO ReportingFolder (ID, IDReporting, Name, ChildOrder, IDReportingFolderType) VALUES (@p0, @p1, 'Marketing', 2, @p2)", Guid.NewGuid(), catalogID, Standard);
			Assert.AreEqual(new[] { "Finance" }, Texts(root), "the folders read stay until logout");

			// An uncancelled logout empties and closes the root node, but the node itself stays in
			// the tree.
			Assert.IsTrue(LogOut(context, connection, false));
			Assert.AreEqual(0, root.ChildCount);
			Assert.IsFalse(root.Opened);
			Assert.AreEqual(ReportPaneObjectType.ReportCatalog, pane.SelectedObjectType, "the root is selected");
			Assert.IsNull(pane.SelectedReportCatalog);

			// Logging in again rebuilds the root's children from the catalog, so Marketing now
			// follows Finance.
			LogIn(context, connection);
			Assert.AreEqual(new[] { "Finance", "Marketing" }, Texts(root), "the next login reads the catalog's folders again");
		}
	}
}
