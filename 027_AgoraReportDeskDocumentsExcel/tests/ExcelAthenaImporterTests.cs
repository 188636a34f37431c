/*
 * Builds a three-sheet Excel 97-2003 workbook in memory with NPOI and checks what
 * ExcelAthenaImporter takes from it. Without import options the Summary and Data sheets are
 * imported; with only Totals selected, the result has one sheet and keeps the GrandTotal workbook
 * name that refers to it.
 */
using System.IO;
using Agora.Athena.Datasources;
using Agora.ReportDesk.Documents.Excel.Publishing;
using NPOI.HSSF.UserModel;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	/// <summary>
	/// The sheets and names that ExcelAthenaImporter takes from a workbook.
	/// </summary>
	[TestFixture]
	public class ExcelAthenaImporterTests
	{
		/// <summary>Three visible sheets and a workbook name on the last one.</summary>
		private static byte[] Workbook()
		{
			HSSFWorkbook book = new HSSFWorkbook();
			// Each sheet gets one cell in its first row; Totals holds the number 42.
			book.CreateSheet("Summary").CreateRow(0).CreateCell(0).SetCellValue("North");
			book.CreateSheet("Data").CreateRow(0).CreateCell(0).SetCellValue("Raw figures");
			book.CreateSheet("Totals").CreateRow(0).CreateCell(0).SetCellValue(42);
			var name = book.CreateName();
			name.NameName = "GrandTotal";
			// The name refers to Totals!A1, so it survives only when Totals is imported.
			name.RefersToFormula = "Totals!$A$1";
			using (MemoryStream stream = new MemoryStream())
			{
				book.Write(stream);
				// Writes the workbook to memory and returns the file bytes.
				return stream.ToArray();
			}
		}

		[Test]
		public void ImportWithoutASelection_TakesTheVisibleSheets()
		{
			// The overload without import options.
			AthenaWorkbook workbook = ExcelAthenaImporter.FromData(Workbook(), "user", "pw");
			Assert.IsTrue(workbook.ContainsSheet("Summary"));
			Assert.IsTrue(workbook.ContainsSheet("Data"));
		}

		[Test]
		public void ImportOfTheLastSheetOnly_KeepsItsWorkbookName()
		{
			ExcelImportOptions options = new ExcelImportOptions();
			options.SelectedSheets.Add("Totals");
			AthenaWorkbook workbook = ExcelAthenaImporter.FromData(Workbook(), options, "user", "pw");
			// Only the selected sheet is imported, and the name on it is kept.
			Assert.AreEqual(1, workbook.SheetsCount);
			Assert.AreEqual(1, workbook.NamedRangeCount);
		}
	}
}
