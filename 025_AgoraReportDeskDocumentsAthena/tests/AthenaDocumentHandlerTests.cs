/*
 * NUnit tests that drive the Athena document handler through the ReportDesk document registry. All
 * tests share one repository and admin user, created once per fixture. One helper writes a small
 * workbook into the repository, and another turns the handler's portal link into the query the
 * handler reads back. The tests check three things: that portal HTML is rendered and a per-session
 * copy is kept, that a browser notice is returned for a display request, and that values from the
 * server configuration panel reach the Athena manager. The fixture runs in an STA apartment
 * because one test works with Windows Forms controls.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Agora.Athena.Datasources;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Athena;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class AthenaDocumentHandlerTests
	{
		private ReportDeskUser _admin;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			_admin = ReportDeskRepository.Create("agora_reportdesk_athena_test");
		}

		/// <summary>
		/// A2 triples A1 and formats the result with two decimals, so an A1 of "14" becomes
		/// "42.00", the text the rendering test looks for.
		/// </summary>
		private static string WriteWorkbook(string name, string a1)
		{
			AthenaWorkbook wb = new AthenaWorkbook(10, 4, "admin", "adminpw");
			AthenaWorksheet sheet = wb.GetSheetAt(0);
			sheet.SetFormulaAt("A1", a1);
			sheet.SetFormulaAt("A2", "=TEXT(A1*3,\"0.00\")");
			wb.Recalculate();
			// WriteFile with no bytes only yields a repository path; the empty file is then
			// deleted before SaveAs writes the workbook there.
			string file = ReportDeskRepository.WriteFile(name, new byte[0]);
			File.Delete(file);
			wb.SaveAs(file);
			return file;
		}

		private NameValueCollection Query(ReportDeskBaseDocument handler, ReportDeskNode node)
		{
			NameValueCollection query = new NameValueCollection();
			// The link is treated as a single key=value pair; anything after a second '=' would be
			// dropped.
			string[] link = handler.GetPortalNodeLink(node, _admin, null).Split('=');
			query[link[0]] = link[1];
			return query;
		}

		[Test]
		public void AddedWorkbook_IsRenderedForThePortalAndKeptForTheSession()
		{
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(AthenaDocumentHandler.Category);
			Assert.IsInstanceOf<AthenaDocumentHandler>(handler);
			// The node's title is the file name and its code is the name without the extension.
			ReportDeskNode node = handler.AddFile(WriteWorkbook("Budget.ath", "14"), 0, _admin);
			Assert.AreEqual("Budget.ath", node.Title);
			Assert.AreEqual("Budget", node.Code);

			string html = handler.GetPortalHtml(Query(handler, node), "", "S1", _admin, 1, 1, true);

			StringAssert.StartsWith("<div id=\"panel\" class=\"panel\">", html);
			StringAssert.Contains("42.00", html);

			// later pages of the session come from its open copy in the Athena manager
			Assert.IsTrue(Agora.Athena.AthenaManager.Instance.Contains("S1_" + node.NodeID));
			// The manager's key is the session ID, an underscore and the node ID, so another
			// session has no copy.
			Assert.IsFalse(Agora.Athena.AthenaManager.Instance.Contains("S2_" + node.NodeID));
		}

		[Test]
		public void PortalHtml_GivesTheBrowserNoticeWithoutOpeningTheWorkbook()
		{
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(AthenaDocumentHandler.Category);
			NameValueCollection query = new NameValueCollection();
			// The test expects the notice text when IsIE is "false", for a display ID that no
			// added node is known to have.
			query["DisplayID"] = "987654";
			query["IsIE"] = "false";

			string html = handler.GetPortalHtml(query, "", "S3", _admin, 1, 1, true);

			StringAssert.StartsWith("Sheet can not be viewed on Internet Explorer", html);
		}

		[Test]
		public void ServerConfiguration_SetsUpTheAthenaManager()
		{
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(AthenaDocumentHandler.Category);
			ReportDeskServerConfigHandler config = handler.ServerConfigHandler;
			Form panel = (Form) config;
			// no engine connections are opened here
			((NumericUpDown) panel.Controls.Find("udConnectionPoolSize", true)[0]).Value = 0;
			((NumericUpDown) panel.Controls.Find("udIdleTime", true)[0]).Value = 7;
			((CheckBox) panel.Controls.Find("chkAllowSerialize", true)[0]).Checked = false;
			// The panel's saved XML is wrapped in an Athena element, and Read() positions the
			// reader on it before it is handed to LoadBrowserSettings.
			XmlTextReader settings = new XmlTextReader(new StringReader("<Athena>" + config.ServerConfigSave + "</Athena>"));
			settings.Read();

			handler.LoadBrowserSettings(settings);

			Assert.AreEqual(7, Agora.Athena.AthenaManager.Instance.IdleTime);
			Assert.IsFalse(Agora.Athena.AthenaManager.Instance.AllowSerialization);
		}
	}
}
