/*
 * Exercises the text handler end to end on a fresh repository. It covers adding a .txt file,
 * publishing with options parsed from XML, reading the page back through the portal, republishing,
 * and the portal's refusals. Publishing runs on the test thread through PublishNodeOnThisThread.
 * The portal finds the document through the TextID query value and renders it only once the node
 * has been published.
 */
using System;
using System.Collections.Specialized;
using System.Drawing;
using System.Text;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Publishing;
using Agora.ReportDesk.Documents.Text;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class TextDocumentHandlerTests
	{
		private ReportDeskUser _admin;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			_admin = ReportDeskRepository.Create("agora_reportdesk_text_test");
		}

		[Test]
		public void AddedText_IsPublishedAndShownInThePortal()
		{
			string file = ReportDeskRepository.WriteFile("notes.txt", Encoding.UTF8.GetBytes("Sales <up>\r\n\tby 5%"));
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(file);
			Assert.IsInstanceOf<TextDocumentHandler>(handler);
			ReportDeskNode node = handler.AddFile(file, 0, _admin);
			Assert.IsFalse(handler.GetIsPublished(node, _admin));
			Assert.AreEqual("notes", node.Code);

			// The XML gives only the colour and size. The expected style shows the family as
			// Arial, Color.Red's ARGB value as #FF0000, and size 9 as 9pt.
			ReportDeskPublishingOptions options = handler.GetDefaultPublishingOptions(new ReportDeskDefaultSettings(200, 20),
				"<Options><ForeColour>" + Color.Red.ToArgb() + "</ForeColour><Size>9</Size></Options>", true, node, _admin, false);
			handler.PublishNodeOnThisThread(node, options, _admin, false);

			ReportDeskNode stored = ReportDeskData.GetNode(node.NodeID, TextDocumentHandler.CATEGORY, _admin, ReportDeskSecurity.SecurityModes.Read);
			Assert.IsTrue(handler.GetIsPublished(stored, _admin));
			Assert.IsTrue(handler.GetIsPortalDisplayable(stored, _admin));
			NameValueCollection query = new NameValueCollection();
			query["TextID"] = stored.NodeID.ToString();
			string html = handler.GetPortalHtml(query, "", "S1", _admin, 0, 0, false);
			StringAssert.Contains("font-size:9pt;font-family:Arial;color:#FF0000", html);
			// The expected text shows the conversion: < and > become entities, CRLF becomes one
			// <br>, and the tab becomes three &nbsp;.
			StringAssert.Contains("Sales &lt;up&gt;<br>&nbsp;&nbsp;&nbsp;by 5%", html);
			// With the last argument true, the result is a whole page starting with <html><body.
			StringAssert.StartsWith("<html><body", handler.GetPortalHtml(query, "", "S1", _admin, 0, 0, true));
		}

		[Test]
		public void Republishing_ReplacesThePublishedPage()
		{
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(TextDocumentHandler.CATEGORY);
			ReportDeskNode node = handler.CreateNew("Empty", 0, _admin);
			ReportDeskPublishingOptions options = handler.GetDefaultPublishingOptions(null, "", true, node, _admin, false);
			handler.PublishNodeOnThisThread(node, options, _admin, false);
			// Link2ID points at the published page's blob. Each publish must store a new blob and
			// delete the previous one, so reading the first one afterwards throws.
			int first = node.Link2ID;

			handler.PublishNodeOnThisThread(node, options, _admin, false);

			Assert.AreNotEqual(first, node.Link2ID);
			Assert.Throws<Exception>(() => ReportDeskData.GetBlob(first, TextDocumentHandler.CATEGORY, _admin));
		}

		[Test]
		public void PortalHtml_RefusesAnUnpublishedDocument()
		{
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(TextDocumentHandler.CATEGORY);
			ReportDeskNode node = handler.CreateNew("Draft", 0, _admin);
			NameValueCollection query = new NameValueCollection();

			// The refusals come in order: a missing TextID fails first, then a node that exists
			// but was never published.
			Exception e = Assert.Throws<Exception>(() => handler.GetPortalHtml(query, "", "S1", _admin, 0, 0, true));
			Assert.AreEqual("Cannot Find Text Node ID", e.Message);
			query["TextID"] = node.NodeID.ToString();
			e = Assert.Throws<Exception>(() => handler.GetPortalHtml(query, "", "S1", _admin, 0, 0, true));
			Assert.AreEqual("Text Document Has Not Been Published", e.Message);
		}
	}
}
