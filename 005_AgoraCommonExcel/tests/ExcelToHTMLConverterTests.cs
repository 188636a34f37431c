/*
 * Writes a small .xls workbook with NPOI once per fixture, then runs the Excel-to-HTML converter
 * over it. The steps are sheet details, page building, and conversion of the worksheet loaded
 * through GemBox into an HTML table. The converter checks a private static licence flag. Each test
 * sets that flag by reflection before it calls the converter, so the tests work in any order, and
 * teardown clears it.
 */
using System;
using System.Collections;
using System.IO;
using System.Reflection;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NUnit.Framework;
using Agora.Common.Base;
using Agora.Common.Excel;
using GemBox.ExcelLite;

namespace Agora.Common.Excel.Tests
{
    [TestFixture]
    public class ExcelToHTMLConverterTests
    {
        private string _file;

        /// <summary>
        /// The field is looked up by name, so renaming _licenseSet makes SetValue fail with a null
        /// reference in every test here.
        /// </summary>
        private static void SetLicensed(bool licensed)
        {
            // The converter's own licence flag, in the state a passed licence call leaves.
            typeof(ExcelToHTMLConverter).GetField("_licenseSet", BindingFlags.NonPublic | BindingFlags.Static)
                .SetValue(null, licensed);
        }

        [OneTimeSetUp]
        public void WriteWorkbook()
        {
            // A GUID in the file name keeps repeated or parallel runs from sharing the file.
            _file = Path.Combine(Path.GetTempPath(), "exceltohtml-" + Guid.NewGuid().ToString("N") + ".xls");
            HSSFWorkbook book = new HSSFWorkbook();
            ISheet sheet = book.CreateSheet("Sales");
            IRow header = sheet.CreateRow(0);
            header.CreateCell(0).SetCellValue("Region");
            header.CreateCell(1).SetCellValue("Total");
            IRow north = sheet.CreateRow(1);
            north.CreateCell(0).SetCellValue("North");
            north.CreateCell(1).SetCellValue(-1234.5);
            ICellStyle money = book.CreateCellStyle();
            // The second section shows negatives with a leading minus and in red, which the HTML
            // check expects as -1,234.50.
            money.DataFormat = book.CreateDataFormat().GetFormat("#,##0.00;[Red]-#,##0.00");
            north.GetCell(1).CellStyle = money;
            sheet.CreateRow(2).CreateCell(0).SetCellValue("Merged");
            // Row 2 is merged across columns 0 and 1, which the HTML should show as colspan=2.
            sheet.AddMergedRegion(new CellRangeAddress(2, 2, 0, 1));
            IRow south = sheet.CreateRow(3);
            south.CreateCell(0).SetCellValue("South");
            south.CreateCell(1).SetCellValue(987.25);
            IName name = book.CreateName();
            name.NameName = "Totals";
            // One workbook-level name over B1:B2, so the sheet details report one named range.
            name.RefersToFormula = "Sales!$B$1:$B$2";
            using (FileStream stream = File.Create(_file))
                book.Write(stream);
        }

        [OneTimeTearDown]
        public void DeleteWorkbook()
        {
            // Clearing the flag leaves the static state as a fresh run would find it.
            SetLicensed(false);
            if (_file != null && File.Exists(_file)) File.Delete(_file);
        }

        [Test]
        public void ConvertsASheetToAnHtmlTable()
        {
            SetLicensed(true);
            ExcelToHTMLOptions options = new ExcelToHTMLOptions();

            AgoraResult details = ExcelToHTMLConverter.GetExcelSheetDetails(_file, options);
            Assert.IsTrue(details.Success, details.ErrorMessage);
            ExcelToHTMLSheetInfo info = (ExcelToHTMLSheetInfo)((ArrayList)details.ExtraObject)[0];
            Assert.AreEqual("Sales", info.SheetName);
            Assert.AreEqual(1, info.NamedRangesCount);
            // The named-range entry reports the range's name through its SheetName property.
            Assert.AreEqual("Totals", info.NamedRange(0).SheetName);

            AgoraResult built = ExcelToHTMLConverter.BuildPages(_file, options);
            Assert.IsTrue(built.Success, built.ErrorMessage);
            ExcelToHTMLPages pages = (ExcelToHTMLPages)((ArrayList)built.ExtraObject)[0];

            ExcelFile file = new ExcelFile();
            file.LoadXls(_file);
            // The pages built from the file are paired with the same file loaded through GemBox.
            AgoraResult html = ExcelToHTMLConverter.Convert(file.Worksheets[0], pages, 0, 0, options);
            Assert.IsTrue(html.Success, html.ErrorMessage);
            string table = (string)html.ExtraObject;
            StringAssert.Contains("North", table);
            StringAssert.Contains("-1,234.50", table);
            StringAssert.Contains("987.25", table);
            // South's 987.25 has no style, so it uses the General format, and that format's name
            // must not leak into the cell text.
            StringAssert.DoesNotContain("General", table);
            StringAssert.Contains("colspan=2", table);
        }

        [Test]
        public void RefusesWorkWhileNoLicenceIsSet()
        {
            SetLicensed(false);
            AgoraResult result = ExcelToHTMLConverter.BuildPages(_file, new ExcelToHTMLOptions());
            Assert.IsFalse(result.Success);
            StringAssert.Contains("License", result.ErrorMessage);
        }
    }
}
