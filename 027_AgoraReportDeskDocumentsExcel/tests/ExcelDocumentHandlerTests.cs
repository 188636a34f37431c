/*
 * End-to-end tests of the Excel handler against a shared test repository, each test adding its own
 * workbook. They add a workbook, publish its sheets statically with the default options, and check
 * that the hidden sheet is left out and that the portal HTML holds the formula result 1234.5 * 2 =
 * 2469. The preview file must match the portal HTML and be gone after cleanup. A second publish
 * must archive the first sheets, and a live publish must be served by the Athena handler. The
 * fixture runs in a single-threaded apartment for the preview panel.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Excel;
using Agora.ReportDesk.Documents.Excel.Publishing;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class ExcelDocumentHandlerTests
	{
		private ReportDeskUser _admin;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			_admin = ReportDeskRepository.Create("agora_reportdesk_excel_test");
		}

		/// <summary>An Excel 97-2003 workbook: a summary with a formula, a data sheet and a hidden sheet.</summary>
		private static string WriteWorkbook(string name)
		{
			HSSFWorkbook book = new HSSFWorkbook();
			ISheet summary = book.CreateSheet("Summary");
			book.CreateSheet("Data").CreateRow(0).CreateCell(0).SetCellValue("Raw figures");
			book.CreateSheet("Secret").CreateRow(0).CreateCell(0).SetCellValue("Hidden figures");
			// Hides the third sheet, index 2, so a publish must leave it out.
			book.SetSheetHidden(2, SheetState.Hidden);
			IRow row = summary.CreateRow(0);
			row.CreateCell(0).SetCellValue("North");
			row.CreateCell(1).SetCellValue(1234.5);
			row.CreateCell(2).CellFormula = "B1*2";
			// Stores the computed value 2469 in the file, next to the formula.
			HSSFFormulaEvaluator.EvaluateAllFormulaCells(book);
			using (MemoryStream stream = new MemoryStream())
			{
				book.Write(stream);
				return ReportDeskRepository.WriteFile(name, stream.ToArray());
			}
		}

		private List<ReportDeskNode> Children(ReportDeskNode node)
		{
			return ReportDeskData.GetChildNodes(node.NodeID, _admin, ReportDeskSecurity.SecurityModes.Read);
		}

		private ReportDeskNode Child(ReportDeskNode node, ExcelPublishedSheetTypes type, string title)
		{
			// Filters on category, node type and title; returns null when no child matches.
			return Children(node).Find(delegate(ReportDeskNode n) { return n.Category == ExcelDocumentHandler.CATEGORY && n.NodeType == (short) type && n.Title == title; });
		}

		private void Publish(ReportDeskBaseDocument handler, ReportDeskNode node, bool live)
		{
			// Empty buffer and no republish give the default options, and the live flag is then
			// set by each test.
			ExcelPublishingOptions options = (ExcelPublishingOptions) handler.GetDefaultPublishingOptions(null, "", false, node, _admin, false);
			options.IsPublishLive = live;
			handler.PublishNodeOnThisThread(node, options, _admin, false);
		}

		private string PortalHtml(ReportDeskBaseDocument handler, ReportDeskNode sheet)
		{
			NameValueCollection query = new NameValueCollection();
			// Splits the handler's portal link into query pairs, taking the text before and after
			// the first '=' of each pair.
			foreach (string pair in handler.GetPortalNodeLink(sheet, _admin, null).Split('&'))
				query[pair.Split('=')[0]] = pair.Split('=')[1];
			// Pages 1 and 1 ask for the first page.
			return handler.GetPortalHtml(query, "", "S1", _admin, 1, 1, true);
		}

		[Test]
		public void AddedWorkbook_PublishesItsVisibleSheetsForThePortalAndPreview()
		{
			string file = WriteWorkbook("Sales.xls");
			// The handler is resolved from the file name.
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(file);
			Assert.IsInstanceOf<ExcelDocumentHandler>(handler);
			ReportDeskNode node = handler.AddFile(file, 0, _admin);
			Assert.AreEqual("Sales", node.Code);

			Publish(handler, node, false);

			Assert.IsNotNull(Child(node, ExcelPublishedSheetTypes.Worksheet, "Data"));
			Assert.IsNull(Child(node, ExcelPublishedSheetTypes.Worksheet, "Secret"));
			ReportDeskNode summary = Child(node, ExcelPublishedSheetTypes.Worksheet, "Summary");
			string html = PortalHtml(handler, summary);
			StringAssert.Contains("North", html);
			StringAssert.Contains("2469", html);

			Assert.IsTrue(handler.GetIsPreviewable(summary, _admin));
			handler.GetPreview(summary, _admin, null);
			// The path the handler writes its preview to for this node.
			string preview = Path.Combine(Path.GetTempPath(), "ExcelPreview", "Preview" + summary.NodeID + ".htm");
			Assert.AreEqual(html, File.ReadAllText(preview));
			handler.CleanUpPreview(summary, _admin);
			Assert.IsFalse(File.Exists(preview));
		}

		[Test]
		public void Republish_ArchivesTheSheetsOfTheLastPublish()
		{
			ReportDeskBaseDocument handler = new ExcelDocumentHandler();
			ReportDeskNode node = handler.AddFile(WriteWorkbook("Archived.xls"), 0, _admin);
			Publish(handler, node, false);
			ReportDeskNode first = Child(node, ExcelPublishedSheetTypes.Worksheet, "Summary");

			// The second publish moves the first Summary node into an archive and adds a new
			// Summary node with another ID.
			Publish(handler, node, false);

			ReportDeskNode archives = Child(node, ExcelPublishedSheetTypes.Archives, "Archives");
			// The first child of the Archives node is the archive created by the second publish.
			ReportDeskNode archive = Children(archives)[0];
			StringAssert.StartsWith("Auto Archive - ", archive.Title);
			ReportDeskNode archived = Children(archive).Find(delegate(ReportDeskNode n) { return n.NodeID == first.NodeID; });
			Assert.AreEqual((short) ExcelPublishedSheetTypes.ArchivedSheet, archived.NodeType);
			Assert.AreNotEqual(first.NodeID, Child(node, ExcelPublishedSheetTypes.Worksheet, "Summary").NodeID);
		}

		[Test]
		public void LivePublish_IsServedByTheAthenaHandler()
		{
			ReportDeskBaseDocument handler = new ExcelDocumentHandler();
			ReportDeskNode node = handler.AddFile(WriteWorkbook("Live.xls"), 0, _admin);

			Publish(handler, node, true);

			ReportDeskNode live = Children(node).Find(delegate(ReportDeskNode n) { return n.Category == ExcelDocumentHandler.ATHENA_CATEGORY; });
			// The Athena handler is looked up by its category, and DisplayID is given the live
			// node's ID.
			ReportDeskBaseDocument athena = ReportDeskDocuments.getDocument(ExcelDocumentHandler.ATHENA_CATEGORY);
			NameValueCollection query = new NameValueCollection();
			query["DisplayID"] = live.NodeID.ToString();
			StringAssert.Contains("2469", athena.GetPortalHtml(query, "", "S1", _admin, 1, 1, true));
		}
	}
}
