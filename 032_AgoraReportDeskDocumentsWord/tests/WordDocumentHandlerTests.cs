/*
 * Exercises the Word document handler against a test repository. A rich text file with an embedded
 * picture is published and previewed. A newly created document is published twice, to check that
 * the first copy is kept under another type. A binary .doc is expected to fail. PublishedChild
 * finds the current published copy among a node's children after each publish.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Word;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class WordDocumentHandlerTests
	{
		private ReportDeskUser _admin;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			_admin = ReportDeskRepository.Create("agora_reportdesk_word_test");
		}

		/// <summary>
		/// Returns the last child, in the order GetChildNodes yields them, whose type is either of
		/// the two archived types; null when none is.
		/// </summary>
		private ReportDeskNode PublishedChild(ReportDeskNode node)
		{
			ReportDeskNode published = null;
			foreach (ReportDeskNode child in ReportDeskData.GetChildNodes(node.NodeID, _admin, ReportDeskSecurity.SecurityModes.Read))
				if (child.NodeType == (int) WordNodeTypes.ArchivedWordDocument || child.NodeType == (int) WordNodeTypes.ArchivedRichTextDocument)
					published = child;
			return published;
		}

		private static string Png()
		{
			using (Bitmap bitmap = new Bitmap(2, 2))
			using (MemoryStream stream = new MemoryStream())
			{
				bitmap.SetPixel(0, 0, Color.Red);
				bitmap.Save(stream, ImageFormat.Png);
				// BitConverter writes bytes as hex pairs joined by dashes, such as "0A-1B";
				// removing the dashes gives "0A1B", the plain hex run an RTF \pict group holds.
				return BitConverter.ToString(stream.ToArray()).Replace("-", "");
			}
		}

		[Test]
		public void AddedRichText_IsPublishedToHtmlWithItsImageAndPreviewed()
		{
			// One paragraph of Arial text followed by a 2 by 2 PNG picture.
			string rtf = @"{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Quarterly figures\par{\pict\pngblip\picw2\pich2 " + Png() + @"}\par}";
			string file = ReportDeskRepository.WriteFile("Figures.rtf", Encoding.ASCII.GetBytes(rtf));
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(file);
			ReportDeskNode node = handler.AddFile(file, 0, _admin);
			Assert.IsInstanceOf<WordDocumentHandler>(handler);
			Assert.AreEqual((int) WordNodeTypes.RichTextDocument, node.NodeType);

			handler.PublishNodeOnThisThread(node, handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false), _admin, false);

			ReportDeskNode published = PublishedChild(node);
			Assert.IsNotNull(published);
			Assert.AreEqual(1, published.Other);
			// Images are recorded as attributes counted from 0, each holding the path that the
			// preview page's src uses.
			ReportDeskAttribute image = ReportDeskData.GetAttribute(published, "Word Image 0", _admin);
			StringAssert.EndsWith("_Images\\image1.png", image.Other);

			Assert.IsTrue(handler.GetIsPreviewable(published, _admin));
			handler.GetPreview(published, _admin, null);
			// The preview page is written under WordPreview in the temp folder, and the test reads
			// the first .htm file found there.
			string preview = Path.Combine(ReportDeskCommon.ToLongPathName(Path.GetTempPath()), "WordPreview");
			string html = File.ReadAllText(Directory.GetFiles(preview, "*.htm")[0]);
			StringAssert.Contains("Quarterly figures", html);
			StringAssert.Contains("<!--<base href=\"", html);
			// The src is the attribute's path with backslashes turned to forward slashes, and the
			// image file must exist at that path under the preview folder.
			StringAssert.Contains("src=\"" + image.Other.Replace('\\', '/') + "\"", html);
			Assert.IsTrue(File.Exists(Path.Combine(preview, image.Other.Replace('\\', '/'))));
		}

		[Test]
		public void CreatedWordDocument_IsPublishedAndRepublishArchivesTheFirst()
		{
			// Built directly rather than looked up, since there is no file whose extension would
			// choose the handler.
			ReportDeskBaseDocument handler = new WordDocumentHandler();
			ReportDeskNode node = handler.CreateNew("Minutes", 0, _admin);

			handler.PublishNodeOnThisThread(node, handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false), _admin, false);
			ReportDeskNode first = PublishedChild(node);
			Assert.AreEqual((int) WordNodeTypes.ArchivedWordDocument, first.NodeType);

			handler.PublishNodeOnThisThread(node, handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false), _admin, false);
			ReportDeskNode second = PublishedChild(node);
			Assert.AreNotEqual(first.NodeID, second.NodeID);
			// The first copy is read again by its ID: the second publish turned it into the
			// PublishedWordDocument type with an "Auto Archive " title.
			ReportDeskNode archived = ReportDeskData.GetNode(first.NodeID, WordDocumentHandler.CATEGORY, _admin, ReportDeskSecurity.SecurityModes.Read);
			Assert.AreEqual((int) WordNodeTypes.PublishedWordDocument, archived.NodeType);
			StringAssert.StartsWith("Auto Archive ", archived.Title);
		}

		[Test]
		public void WordBinaryDocument_FailsToPublish()
		{
			// an OLE compound file: the Word binary format that the stand-in refuses
			byte[] doc = new byte[] { 0xD0, 0xCF, 0x11, 0xE0, 0xA1, 0xB1, 0x1A, 0xE1, 0, 0, 0, 0 };
			string file = ReportDeskRepository.WriteFile("Binary.doc", doc);
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(file);
			ReportDeskNode node = handler.AddFile(file, 0, _admin);

			// Assert.Catch accepts any exception type, and no published child may be left behind
			// after the failure.
			Assert.Catch(() => handler.PublishNodeOnThisThread(node, handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false), _admin, false));
			Assert.IsNull(PublishedChild(node));
		}
	}
}
