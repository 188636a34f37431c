using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Torvodex.ListControls;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.Panes.ReportPane;

namespace Torvodex.Reporting.Panes.Tests
{
	[TestFixture]
	public class ReportPaneTests
	{
		private IReport sales;
		private IFolder finance;
		private IConnectionReportCatalog catalog;
		private IApplicationConnection connection;
		private int released;

		[SetUp]
		public void CreateRepository()
		{
			released = 0;
			sales = RepositoryObject.Create<IReport>(new Dictionary<string, object>
			{
				{ "Name", "Sales" }, { "UniqueName", "SALES" }, { "ID", Guid.NewGuid() }
			});
			IFolder plans = RepositoryObject.Create<IFolder>(new Dictionary<string, object>
			{
				{ "Name", "Plans" },
				{ "Folders", Items<IFolderCollection>() },
				{ "Reports", Items<IReportCollection>() }
			});
			finance = RepositoryObject.Create<IFolder>(new Dictionary<string, object>
			{
				{ "Name", "Finance" },
				{ "Folders", Items<IFolderCollection>(plans) },
				{ "Reports", Items<IReportCollection>(sales) }
			});
			catalog = RepositoryObject.Create<IConnectionReportCatalog>(new Dictionary<string, object>
			{
				{ "Name", "Company reports" },
				{ "Folders", Items<IFolderCollection>(finance) },
				{ "ReleaseFolders", (Action)(() => released++) }
			});
			connection = RepositoryObject.Create<IApplicationConnection>(new Dictionary<string, object>
			{
				{ "ReportCatalog", catalog }
			}, typeof(IApplicationConnectionSubSystems));
		}

		private static T Items<T>(params object[] items)
		{
			return RepositoryObject.Create<T>(new Dictionary<string, object> { { "Items", items } });
		}

		private static IApplicationContext NewContext()
		{
			return RepositoryObject.Create<IApplicationContext>(new Dictionary<string, object>());
		}

		private static void LogIn(IApplicationContext context, IApplicationConnection connection)
		{
			RepositoryObject.Raise(context, "LoggedIn", context, new LoggedInOutEventArgs(connection));
		}

		/// <summary>The main window asks the panes; true where the logout goes on.</summary>
		private static bool LogOut(IApplicationContext context, IApplicationConnection connection, bool cancelledElsewhere)
		{
			LoggingInOutEventArgs e = new LoggingInOutEventArgs(connection) { Cancel = cancelledElsewhere };
			RepositoryObject.Raise(context, "LoggingOut", context, e);
			return !e.Cancel;
		}

		private static string[] Texts(ITreeNode node)
		{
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
				financeNode.Opened = true;
				Assert.AreEqual(new[] { "Plans", "Sales" }, Texts(financeNode));
				Assert.IsTrue(financeNode[0].IsParent, "a sub folder can be opened");
				Assert.IsFalse(financeNode[1].IsParent, "a report has no branch");

				Assert.IsTrue(pane.Select(sales));
				Assert.AreEqual(ReportPaneObjectType.Report, pane.SelectedObjectType);
				Assert.AreSame(sales, pane.SelectedReport);
				form.Refresh();
			}
		}

		[Test]
		public void LogoutEmptiesTheTreeUnlessCancelled()
		{
			IApplicationContext context = NewContext();
			ReportPane.ReportPane pane = new ReportPane.ReportPane(context);
			LogIn(context, connection);
			ITreeNode root = pane.PaneView.UsedDocument.RootNode[0];

			Assert.IsFalse(LogOut(context, connection, true));
			Assert.AreEqual(1, root.ChildCount, "a cancelled logout keeps the tree");
			Assert.AreEqual(0, released);

			Assert.IsTrue(LogOut(context, connection, false));
			Assert.AreEqual(0, root.ChildCount);
			Assert.IsFalse(root.Opened);
			Assert.AreEqual(1, released, "the catalog's folders are released once");
			Assert.AreEqual(ReportPaneObjectType.ReportCatalog, pane.SelectedObjectType, "the root is selected");
			Assert.IsNull(pane.SelectedReportCatalog);

			LogIn(context, connection);
			Assert.AreEqual(new[] { "Finance" }, Texts(root), "the next login fills the tree again");
		}
	}
}
