/*
 * Drives the PowerPoint handler end to end on a repository created once for the fixture. A file
 * that begins like a compound document is added and published. The tests then check its single
 * slide node, the slide's preview, portal HTML and image file. They also check that republishing
 * replaces the slide node, and that a portal query missing its keys is refused.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.PowerPoint;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	/// <summary>
	/// The tests run on an STA thread because the preview is a Windows Forms panel holding a
	/// PictureBox.
	/// </summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class PowerPointDocumentHandlerTests
	{
		// the start of a compound document, as a .ppt file begins
		private static readonly byte[] Ppt = { 0xD0, 0xCF, 0x11, 0xE0, 0xA1, 0xB1, 0x1A, 0xE1, 0, 0, 0, 0 };
		private ReportDeskUser _admin;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			_admin = ReportDeskRepository.Create("agora_reportdesk_powerpoint_test");
		}

		/// <summary>
		/// Writes the bytes as a .ppt file, lets getDocument pick the handler from that file, and
		/// adds the file under parent 0. It then publishes with the default options. The handler is
		/// handed back so that tests can call it again.
		/// </summary>
		private ReportDeskNode Publish(out ReportDeskBaseDocument handler)
		{
			string file = ReportDeskRepository.WriteFile("Board Pack.ppt", Ppt);
			handler = ReportDeskDocuments.getDocument(file);
			ReportDeskNode node = handler.AddFile(file, 0, _admin);
			// Publishing on this thread means the slide nodes already exist when the call returns.
			handler.PublishNodeOnThisThread(node, handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false), _admin, false);
			return node;
		}

		[Test]
		public void AddedPresentation_IsPublishedToSlidesThatArePreviewedAndShown()
		{
			ReportDeskBaseDocument handler;
			ReportDeskNode node = Publish(out handler);

			Assert.IsInstanceOf<PowerPointDocumentHandler>(handler);
			Assert.IsTrue(handler.GetIsPublished(node, _admin));
			List<ReportDeskNode> slides = ReportDeskData.GetChildNodes(node.NodeID, _admin, ReportDeskSecurity.SecurityModes.Read);
			Assert.AreEqual(1, slides.Count);
			ReportDeskNode slide = slides[0];
			Assert.AreEqual("Slide1", slide.Code);
			Assert.AreEqual(node.NodeID, handler.GetPublishableNode(slide, _admin).NodeID);
			Assert.IsTrue(handler.GetIsPreviewable(slide, _admin));
			Panel preview = handler.GetPreview(slide, _admin, null);
			// The panel's first control is the PictureBox, as frmPreview builds it; the test
			// expects a slide image 640 pixels wide.
			Assert.AreEqual(640, ((PictureBox)preview.Controls[0]).Image.Width);

			string images = Path.Combine(Path.GetTempPath(), "rd-session-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
			Directory.CreateDirectory(images);
			NameValueCollection query = new NameValueCollection();
			// The link is "key=value" pairs joined by '&'; each pair becomes a query entry. A
			// value keeps only the text between the first and second '='.
			foreach (string pair in handler.GetPortalNodeLink(slide, _admin, null).Split(new[] { '&' }, StringSplitOptions.RemoveEmptyEntries))
				query[pair.Split('=')[0]] = pair.Split('=')[1];
			// With session id "S1", the HTML points at Images/SessionBased/S1/Slide1.jpg, and the
			// image itself is written into the folder passed in.
			StringAssert.Contains("<IMG src=\"Images/SessionBased/S1/Slide1.jpg\"", handler.GetPortalHtml(query, images, "S1", _admin, 0, 0, true));
			Assert.IsTrue(File.Exists(images + "Slide1.jpg"));
		}

		[Test]
		public void Republishing_ReplacesTheSlidesAndLeavesNoTemporaryNode()
		{
			ReportDeskBaseDocument handler;
			ReportDeskNode node = Publish(out handler);
			int first = ReportDeskData.GetChildNodes(node.NodeID, _admin, ReportDeskSecurity.SecurityModes.Read)[0].NodeID;

			handler.PublishNodeOnThisThread(node, handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false), _admin, false);

			List<ReportDeskNode> slides = ReportDeskData.GetChildNodes(node.NodeID, _admin, ReportDeskSecurity.SecurityModes.Read);
			Assert.AreEqual(1, slides.Count);
			Assert.AreNotEqual(first, slides[0].NodeID);
			// No node may remain under parent -1, which is where this test looks for a leftover
			// temporary node after republishing.
			Assert.AreEqual(0, ReportDeskData.GetChildNodes(-1, _admin, ReportDeskSecurity.SecurityModes.Read).Count);
		}

		[Test]
		public void PortalQuery_WithoutItsKeysIsRefused()
		{
			// Here the handler is picked by its category, not by a file.
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(PowerPointDocumentHandler.CATEGORY);
			NameValueCollection query = new NameValueCollection();

			// An empty query fails on the missing RMP key first. With RMP set to "x", it then
			// fails on parsing that value as an integer.
			Exception e = Assert.Throws<Exception>(() => handler.GetPortalHtml(query, "", "S1", _admin, 0, 0, true));
			StringAssert.Contains("Relative Mount Point Not Found In Query String", e.Message);
			query["RMP"] = "x";
			e = Assert.Throws<Exception>(() => handler.GetPortalHtml(query, "", "S1", _admin, 0, 0, true));
			StringAssert.Contains("Relative Mount Point Value Not A Valid Integer", e.Message);
		}
	}
}
