/*
 * Exercises the BIRT document handler against a test repository: adding a report design,
 * publishing it to a static HTML child through a runtime engine folder named in settings XML, and
 * failing when that folder has no engine. The admin user and the handler come from a one-time
 * setup and are shared by every test. UseEngine changes the shared handler's settings, so the
 * engine folder chosen by one test stays in place for the tests that run after it. StaticChild
 * finds the published output under a node, or returns null when there is none.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Birt;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	[TestFixture]
	public class BirtDocumentHandlerTests
	{
		/// <summary>
		/// The report design used by every test: one data source with a user property and an
		/// encrypted password property, a string scalar parameter named Year with id 7, a label
		/// whose text holds a link to another design, and an HTML text item whose CDATA content
		/// spans a line break.
		/// </summary>
		private const string Design =
			"<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n" +
			"<report xmlns=\"http://www.eclipse.org/birt/2005/design\" version=\"3.2.14\">\n" +
			"<data-sources>\n<oda-data-source extensionID=\"agorajdbcoda\" name=\"Agora\">\n" +
			"<property name=\"odaUser\">designer</property>\n<encrypted-property name=\"odaPassword\">c2VjcmV0</encrypted-property>\n" +
			"</oda-data-source>\n</data-sources>\n" +
			"<parameters>\n<scalar-parameter name=\"Year\" id=\"7\">\n<property name=\"dataType\">string</property>\n</scalar-parameter>\n</parameters>\n" +
			"<body>\n<label><text-property name=\"text\">Sales by <a href=\"region.rptdesign\">Region</a></text-property></label>\n" +
			"<text id=\"9\">\n<property name=\"contentType\">html</property>\n<text-property name=\"content\"><![CDATA[Figures for\n<b>the year</b>]]></text-property>\n</text>\n</body>\n" +
			"</report>\n";

		private ReportDeskUser _admin;
		private BirtDocumentHandler _handler;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			// Creates the test repository under this name and returns its admin user, once for the
			// whole fixture.
			_admin = ReportDeskRepository.Create("agora_reportdesk_birt_test");
			// The handler is looked up by its file extension; the cast throws if the registry
			// returns a handler of another type.
			_handler = (BirtDocumentHandler) ReportDeskDocuments.getDocument(BirtDocumentHandler.FileExtension);
		}

		private void UseEngine(string folder)
		{
			// Builds settings that allow static publishing and set the runtime engine folder; the
			// folder text is concatenated into the XML as it is.
			XmlTextReader settings = new XmlTextReader(new StringReader("<BIRT><AllowStatic>Yes</AllowStatic><RuntimeEngine>" + folder + "</RuntimeEngine></BIRT>"));
			// Moves the reader onto the root BIRT element before the handler reads from it.
			settings.Read();
			_handler.LoadSettingsFromXML(settings);
		}

		private ReportDeskNode StaticChild(ReportDeskNode node)
		{
			// Returns the first child of the Static node type; the failure test relies on the null
			// when no child has that type.
			foreach (ReportDeskNode child in ReportDeskData.GetChildNodes(node.NodeID, _admin, ReportDeskSecurity.SecurityModes.Read))
				if (child.NodeType == (short) BirtDocumentHandler.NodeTypes.Static)
					return child;
			return null;
		}

		[Test]
		public void AddedDesign_IsPublishedToStaticHtmlByTheReportEngine()
		{
			// The engine folder is stubs/BirtRuntime, four levels above the repository folder,
			// resolved to a full path.
			UseEngine(Path.GetFullPath(Path.Combine(ReportDeskRepository.Folder, "../../../../stubs/BirtRuntime")));
			ReportDeskNode node = _handler.AddFile(ReportDeskRepository.WriteFile("Sales.rptdesign", Encoding.UTF8.GetBytes(Design)), 0, _admin);

			// Default options with no settings, an empty last-publish buffer and no republish;
			// publishing on the calling thread lets the output be checked right after.
			_handler.PublishNodeOnThisThread(node, _handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false), _admin, false);

			ReportDeskNode published = StaticChild(node);
			Assert.AreEqual("Sales.rptdesign", published.Title);
			// The published page is read as ASCII text.
			string html = Encoding.ASCII.GetString(ReportDeskData.GetBlob(published.BlobID, BirtDocumentHandler.Category, _admin).GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER"));
			// links to other reports only work in the BIRT viewer: they become plain spans
			StringAssert.Contains("Sales by <span href=\"region.rptdesign\">Region</span>", html);
			// The line break inside the CDATA content is expected to appear as a single space in
			// the HTML.
			StringAssert.Contains("Figures for <b>the year</b>", html);
		}

		[Test]
		public void ImportedDesign_KeepsItsParametersAndNoDataSourceLogon()
		{
			// Adds the same design under a different file name, so this node is independent of the
			// other tests' nodes.
			ReportDeskNode node = _handler.AddFile(ReportDeskRepository.WriteFile("Logon.rptdesign", Encoding.UTF8.GetBytes(Design)), 0, _admin);

			// The design's scalar parameter is expected to mark the node with the HasParameters
			// subtype.
			Assert.AreEqual((short) BirtDocumentHandler.NodeSubTypeOptions.HasParameters, node.NodeSubType);
			ReportDeskAttribute parameters = ReportDeskData.GetAttribute(node, "Parameters", _admin);
			// The Parameters attribute's value is a blob ID stored as a decimal, so it is unboxed
			// to decimal before the cast to int.
			StringAssert.Contains("Year", Encoding.UTF8.GetString(ReportDeskData.GetBlob((int) (decimal) parameters.Value, BirtDocumentHandler.Category, _admin).GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER")));
			string stored = Encoding.UTF8.GetString(ReportDeskData.GetBlob(node.BlobID, BirtDocumentHandler.Category, _admin).GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER"));
			// The stored design is expected to hold markers in place of the data source user and
			// password, and none of the original encrypted value.
			StringAssert.Contains("<property name=\"odaUser\"><!--%[USR]%--></property>", stored);
			StringAssert.Contains("<encrypted-property name=\"odaPassword\"><!--%[PWD]%--></encrypted-property>", stored);
			StringAssert.DoesNotContain("c2VjcmV0", stored);
		}

		[Test]
		public void Publish_FailsWithoutTheReportEngine()
		{
			// A folder under the temp path that the test expects to hold no engine.
			UseEngine(Path.Combine(Path.GetTempPath(), "no-birt-runtime"));
			ReportDeskNode node = _handler.AddFile(ReportDeskRepository.WriteFile("Missing.rptdesign", Encoding.UTF8.GetBytes(Design)), 0, _admin);

			// Assert.Catch accepts an exception of any type and returns it, so only its message is
			// checked.
			Exception e = Assert.Catch(() => _handler.PublishNodeOnThisThread(node, _handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false), _admin, false));

			StringAssert.StartsWith("Cannot find Publishing Engine 'genReport.bat'", e.Message);
			// A failed publish must leave no static child behind.
			Assert.IsNull(StaticChild(node));
		}
	}
}
