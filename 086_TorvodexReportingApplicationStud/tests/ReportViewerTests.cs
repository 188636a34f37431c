/*
 * Tests ReportViewer's life cycle against an ApplicationStudio over an ApplicationClass host, and
 * its border layout. The first test covers the failures before login: no studio, a studio that is
 * not logged in, a null login, and an attempt to assign a second studio. The second test builds a
 * session from RepositoryObject stubs whose ReleaseFolders and LogOut count their calls, logs in,
 * and checks that the viewer's sheet is the host's single engine until logout removes it. The
 * third test checks the one-pixel border around the sheet.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Torvodex.onVision.Application;
using Torvodex.onVision.InteropApplication;
using Torvodex.onVision.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.Panes.Tests;
using Torvodex.Reporting.ApplicationStudio;
using Torvodex.Reporting.ApplicationStudio.ReportViewer;

namespace Torvodex.Reporting.ApplicationStudio.Tests
{
	[TestFixture]
	public class ReportViewerTests
	{
		[Test]
		public void ViewerInAFormShowsNoReportBeforeItsStudioLogsIn()
		{
			ApplicationClass host = new ApplicationClass();
			ApplicationStudio studio = new ApplicationStudio(host);
			using (Form form = new Form { Size = new Size(400, 300) })
			{
				ReportViewer.ReportViewer viewer = new ReportViewer.ReportViewer { Dock = DockStyle.Fill };
				form.Controls.Add(viewer);
				form.Show();
				// A viewer without a studio throws NotInitializedException.
				Assert.Throws<NotInitializedException>(() => viewer.ShowReport(Guid.NewGuid()), "no studio");

				viewer.ApplicationStudio = studio;
				// Assigning a studio that is not logged in registers no engine with the host.
				Assert.AreEqual(0, host.Engines.Count, "a viewer registers its engine only once its studio is logged in");
				Assert.IsNull(viewer.ReportName);
				Assert.Throws<NotInitializedException>(() => viewer.ShowReport("SALES"));
				// Showing by name still reports NotInitialized, while calculating reports
				// NotLoggedIn.
				Assert.Throws<NotLoggedInException>(() => viewer.CalculateReport());
				// A null session fails authentication.
				Assert.Throws<AuthenticationFailedException>(() => studio.Login(null));
				Assert.IsFalse(viewer.ViewerVisible);

				// A second studio is rejected and the first one stays attached.
				Assert.Throws<InvalidOperationException>(() => viewer.ApplicationStudio = new ApplicationStudio(host), "a viewer keeps its one studio");
				Assert.AreSame(studio, viewer.ApplicationStudio);
				form.Close();
			}
		}

		[Test]
		public void LoggedInViewerRunsItsEngineUntilLogout()
		{
			// Incremented by the stub delegates below, so the test can count how often logout
			// reaches the catalog and the connection.
			int released = 0, loggedOut = 0;
			IConnectionReportCatalog catalog = RepositoryObject.Create<IConnectionReportCatalog>(new Dictionary<string, object>
			{
				{ "ReleaseFolders", (Action)(() => released++) }
			});
			// The connection stub supplies the catalog and a LogOut that counts its calls and
			// succeeds. The subsystems interface is passed to Create as well.
			IApplicationConnection connection = RepositoryObject.Create<IApplicationConnection>(new Dictionary<string, object>
			{
				{ "ReportCatalog", catalog },
				{ "LogOut", (Func<bool>)(() => { loggedOut++; return true; }) }
			}, typeof(IApplicationConnectionSubSystems));
			IApplicationInfo info = RepositoryObject.Create<IApplicationInfo>(new Dictionary<string, object>
			{
				{ "Type", ApplicationType.onVision }
			});
			IApplicationContext context = RepositoryObject.Create<IApplicationContext>(new Dictionary<string, object>
			{
				{ "ApplicationInfo", info }
			});
			// The application's callbacks come from an empty stub.
			OVApplication application = new OVApplication(context, RepositoryObject.Create<IOVApplicationCallbacks>(new Dictionary<string, object>()));

			ApplicationClass host = new ApplicationClass();
			ApplicationStudio studio = new ApplicationStudio(host);
			using (Form form = new Form { Size = new Size(400, 300) })
			{
				ReportViewer.ReportViewer viewer = new ReportViewer.ReportViewer { Dock = DockStyle.Fill };
				form.Controls.Add(viewer);
				form.Show();
				viewer.ApplicationStudio = studio;
				List<Guid> loaded = new List<Guid>();
				// Collects the report ID of every ReportLoaded event.
				viewer.ReportLoaded += (sender, e) => loaded.Add(e.Report);

				studio.Login(application.CreateSession(connection));
				Assert.IsTrue(studio.Connected);
				Assert.AreEqual(1, host.Engines.Count, "the viewer's sheet runs as an engine of the host");
				// The registered engine is the viewer's first child control, which is its sheet.
				Assert.AreSame(viewer.Controls[0], host.Engines.Values.Single());

				// An empty ID clears the viewer, returns true and leaves it visible.
				Assert.IsTrue(viewer.ShowReport(Guid.Empty), "an empty id clears the viewer");
				Assert.IsTrue(viewer.ViewerVisible);
				// A report the host cannot load returns false and hides the viewer. Neither call
				// raises ReportLoaded.
				Assert.IsFalse(viewer.ShowReport(Guid.NewGuid()), "a report the host cannot load is not shown");
				Assert.IsFalse(viewer.ViewerVisible);
				Assert.IsEmpty(loaded);

				// Logout removes the engine and calls the catalog's ReleaseFolders and the
				// connection's LogOut once each.
				Assert.IsTrue(studio.Logout());
				Assert.AreEqual(0, host.Engines.Count, "logging out removes the engine");
				Assert.AreEqual(1, released);
				Assert.AreEqual(1, loggedOut);
				// After logout the viewer is uninitialized again, even for an empty ID.
				Assert.Throws<NotInitializedException>(() => viewer.ShowReport(Guid.Empty));
				form.Close();
			}
		}

		[Test]
		public void BorderLeavesOnePixelAroundTheSheet()
		{
			using (ReportViewer.ReportViewer viewer = new ReportViewer.ReportViewer())
			{
				Control sheet = viewer.Controls[0];
				viewer.Size = new Size(200, 100);
				// 200 by 100 minus one pixel on each side leaves 198 by 98 at offset (1, 1).
				Assert.AreEqual(new Rectangle(1, 1, 198, 98), sheet.Bounds);
				viewer.BorderStyle = BorderStyle.None;
				// Without a border the sheet fills the whole client area.
				Assert.AreEqual(new Rectangle(0, 0, 200, 100), sheet.Bounds);
			}
		}
	}
}
