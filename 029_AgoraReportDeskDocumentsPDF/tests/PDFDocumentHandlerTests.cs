/*
 * Adds a small PDF to a fresh repository and checks how the PDF handler previews it in the console
 * and serves it to the portal. AddPdf writes the bytes into a new folder and lets the registry
 * choose the handler from the file. The preview test expects exactly one temporary copy in a
 * PDFPreview folder under the temp path, which CleanUpPreview removes together with the folder.
 * The portal test expects the copy in the session's images folder, named after the node title.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.PDF;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	/// <summary>
	/// The preview hosts a WebBrowser control, which needs a single-threaded apartment.
	/// </summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class PDFDocumentHandlerTests
	{
		private static readonly byte[] Pdf = Encoding.ASCII.GetBytes("%PDF-1.4\n1 0 obj << /Type /Catalog >> endobj\ntrailer << /Root 1 0 R >>\n%%EOF\n");
		private ReportDeskUser _admin;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			_admin = ReportDeskRepository.Create("agora_reportdesk_pdf_test");
		}

		private ReportDeskNode AddPdf(out ReportDeskBaseDocument handler)
		{
			string file = ReportDeskRepository.WriteFile("Q3 Report.pdf", Pdf);
			handler = ReportDeskDocuments.getDocument(file);
			return handler.AddFile(file, 0, _admin);
		}

		[Test]
		public void AddedPdf_IsPreviewedFromTheRepository()
		{
			ReportDeskBaseDocument handler;
			ReportDeskNode node = AddPdf(out handler);

			Assert.IsInstanceOf<PDFDocumentHandler>(handler);
			ReportDeskNode stored = ReportDeskData.GetNode(node.NodeID, PDFDocumentHandler.CATEGORY, _admin, ReportDeskSecurity.SecurityModes.Read);
			Assert.AreEqual("Q3 Report.pdf", stored.Title);
			Assert.AreEqual("Q3 Report", stored.Code);
			Assert.IsTrue(handler.GetIsPreviewable(stored, _admin));

			Panel preview = handler.GetPreview(stored, _admin, null);

			Assert.IsInstanceOf<WebBrowser>(preview.Controls[0]);
			// Exactly one Preview*.pdf must exist, so a second preview copy left in the folder
			// would fail this count.
			string[] written = Directory.GetFiles(Path.Combine(Path.GetTempPath(), "PDFPreview"), "Preview*.pdf");
			Assert.AreEqual(1, written.Length);
			CollectionAssert.AreEqual(Pdf, File.ReadAllBytes(written[0]));
			handler.CleanUpPreview(stored, _admin);
			Assert.IsFalse(Directory.Exists(Path.Combine(Path.GetTempPath(), "PDFPreview")));
		}

		[Test]
		public void PortalHtml_WritesThePdfForTheSessionOrRefusesWithoutANode()
		{
			ReportDeskBaseDocument handler;
			ReportDeskNode node = AddPdf(out handler);
			node.Title = "Plain";
			ReportDeskData.UpdateNode(node, _admin);
			// The trailing separator matters, because the handler's copy is expected at images +
			// "Plain.pdf".
			string images = Path.Combine(Path.GetTempPath(), "rd-session-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
			Directory.CreateDirectory(images);
			NameValueCollection query = new NameValueCollection();
			// The query key is whatever comes before the first '=' in the handler's own portal
			// link, so the test uses the handler's parameter name.
			query[handler.GetPortalNodeLink(node, _admin, null).Split('=')[0]] = node.NodeID.ToString();

			string html = handler.GetPortalHtml(query, images, "S1", _admin, 0, 0, true);

			Assert.AreEqual("<iframe src=\"Images/SessionBased/S1/Plain.pdf\" width=100% height=100%></iframe>", html);
			CollectionAssert.AreEqual(Pdf, File.ReadAllBytes(images + "Plain.pdf"));
			Exception e = Assert.Throws<Exception>(() => handler.GetPortalHtml(new NameValueCollection(), images, "S1", _admin, 0, 0, true));
			Assert.AreEqual("Nothing to display", e.Message);
		}
	}
}
