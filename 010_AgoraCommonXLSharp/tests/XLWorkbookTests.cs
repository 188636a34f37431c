using System;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NUnit.Framework;
using Agora.Common.XLSharp;

namespace Agora.Common.XLSharp.Tests
{
    [TestFixture]
    public class XLWorkbookTests
    {
        private string _file;

        /// <summary>
        /// Writes a two-sheet Excel 97-2003 workbook with strings, numbers, a boolean, formulas
        /// (one across sheets), a bold font, a merged area, a hidden sheet and defined names.
        /// </summary>
        [OneTimeSetUp]
        public void WriteWorkbook()
        {
            _file = Path.Combine(Path.GetTempPath(), "xlsharp-" + Guid.NewGuid().ToString("N") + ".xls");
            HSSFWorkbook book = new HSSFWorkbook();
            ISheet summary = book.CreateSheet("Summary");
            ISheet data = book.CreateSheet("Data");
            book.CreateSheet("Hidden");
            book.SetSheetHidden(2, SheetState.Hidden);

            IRow header = summary.CreateRow(0);
            header.CreateCell(0).SetCellValue("Region");
            header.CreateCell(1).SetCellValue("Total");
            IRow north = summary.CreateRow(1);
            north.CreateCell(0).SetCellValue("North");
            north.CreateCell(1).SetCellValue(1234.5);
            north.CreateCell(2).SetCellValue(true);
            north.CreateCell(3).CellFormula = "B2*2+SUM(Data!A1:A3)";
            north.CreateCell(4).CellFormula = "UPPER(A2)";

            IFont bold = book.CreateFont();
            bold.IsBold = true;
            bold.FontName = "Arial";
            bold.FontHeightInPoints = 14;
            ICellStyle style = book.CreateCellStyle();
            style.SetFont(bold);
            header.GetCell(0).CellStyle = style;

            summary.AddMergedRegion(new CellRangeAddress(3, 4, 0, 2));
            summary.CreateRow(3).CreateCell(0).SetCellValue("Merged");

            for (int i = 0; i < 3; i++)
                data.CreateRow(i).CreateCell(0).SetCellValue(i + 1);
            // Long strings make the shared string table run over into continue records, one of
            // them in two-byte characters.
            data.CreateRow(5).CreateCell(0).SetCellValue(new string('x', 9000) + "end");
            data.CreateRow(6).CreateCell(0).SetCellValue(new string('\u00e9', 3000) + "\u20ac" + new string('y', 6000));
            data.CreateRow(7).CreateCell(0).SetCellValue("after");

            // A picture and a cell comment on the data sheet.
            IDrawing drawing = data.CreateDrawingPatriarch();
            int picture = book.AddPicture(PngBytes(), PictureType.PNG);
            drawing.CreatePicture(new HSSFClientAnchor(0, 0, 0, 0, 2, 1, 4, 5), picture);
            IComment comment = drawing.CreateCellComment(new HSSFClientAnchor(0, 0, 0, 0, 4, 0, 6, 3));
            comment.String = new HSSFRichTextString("checked by audit");
            comment.Author = "auditor";
            data.GetRow(0).GetCell(0).CellComment = comment;

            IName totals = book.CreateName();
            totals.NameName = "Totals";
            totals.RefersToFormula = "Summary!$B$2:$B$5";
            IName local = book.CreateName();
            local.NameName = "Values";
            local.SheetIndex = 1;
            local.RefersToFormula = "Data!$A$1:$A$3";

            HSSFFormulaEvaluator.EvaluateAllFormulaCells(book);
            using (FileStream stream = File.Create(_file))
                book.Write(stream);
        }

        private static byte[] PngBytes()
        {
            using (System.Drawing.Bitmap bitmap = new System.Drawing.Bitmap(4, 4))
            using (MemoryStream stream = new MemoryStream())
            {
                bitmap.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                return stream.ToArray();
            }
        }

        [OneTimeTearDown]
        public void DeleteWorkbook()
        {
            if (_file != null && File.Exists(_file)) File.Delete(_file);
        }

        [Test]
        public void ReadsSheetsCellsAndFormulas()
        {
            XLWorkbook book = XLWorkbook.FromFile(_file, XLPopulateModes.All);

            Assert.IsTrue(book.Settings.IsBiff8);
            Assert.AreEqual(3, book.WorkSheets.Count);
            Assert.AreEqual("Summary", book.WorkSheets[0].Name);
            Assert.AreSame(book.WorkSheets[1], book.WorkSheets["Data"]);
            Assert.AreEqual(XLVisibilityFlags.Hidden, book.WorkSheets[2].Settings.Visibility);

            XLWorksheet summary = book.WorkSheets[0];
            Assert.AreEqual("Region", summary.GetCell(0, 0).Value);
            Assert.AreEqual("North", summary.GetCell(1, 0).Value);
            Assert.AreEqual(1234.5, Convert.ToDouble(summary.GetCell(1, 1).Value));
            Assert.AreEqual(true, summary.GetCell(1, 2).Value);
            Assert.IsNull(summary.GetCell(10, 10));

            XLCell formula = summary.GetCell(1, 3);
            Assert.AreEqual(2475.0, Convert.ToDouble(formula.Value));
            StringAssert.Contains("B2", formula.Formula.ToUpper());
            StringAssert.Contains("SUM(", formula.Formula.ToUpper());
            StringAssert.Contains("'DATA'!A1:A3", formula.Formula.ToUpper());

            XLCell text = summary.GetCell(1, 4);
            Assert.AreEqual("NORTH", text.Value);
            StringAssert.StartsWith("UPPER(", text.Formula.ToUpper());
        }

        [Test]
        public void ReadsStringsThatRunOverIntoContinueRecords()
        {
            XLWorksheet data = XLWorkbook.FromFile(_file, XLPopulateModes.All).WorkSheets[1];

            Assert.AreEqual(new string('x', 9000) + "end", data.GetCell(5, 0).Value);
            Assert.AreEqual(new string('\u00e9', 3000) + "\u20ac" + new string('y', 6000), data.GetCell(6, 0).Value);
            Assert.AreEqual("after", data.GetCell(7, 0).Value);
        }

        [Test]
        public void ReadsPicturesAndCellComments()
        {
            XLWorkbook book = XLWorkbook.FromFile(_file, XLPopulateModes.All);
            XLWorksheet data = book.WorkSheets[1];

            Assert.AreEqual(1, data.Images.Count);
            XLDrawings.XLImage image = data.Images[0];
            Assert.IsFalse(image.IsInvalidShape);
            Assert.AreEqual(1, image.Properties.Blip.PIB);
            Assert.Greater(image.X, 0);
            Assert.Greater(image.Width, 0);
            Assert.Greater(image.Height, 0);
            Assert.IsNotNull(book.GlobalEscherData);

            Assert.AreEqual(1, data.CellComments.Count);
            Assert.AreEqual("checked by audit", data.CellComments[0].Text);
            Assert.AreEqual("auditor", data.CellComments[0].Author);
            Assert.AreEqual(0, data.CellComments[0].Row);
            Assert.AreEqual(0, data.CellComments[0].Column);

            // Drawings are not read in this mode.
            Assert.AreEqual(0, XLWorkbook.FromFile(_file, XLPopulateModes.IgnoreObjects).WorkSheets[1].Images.Count);
        }

        [Test]
        public void ReadsFontsAndMergedCells()
        {
            XLWorkbook book = XLWorkbook.FromFile(_file, XLPopulateModes.All);
            XLWorksheet summary = book.WorkSheets[0];

            XLCell header = summary.GetCell(0, 0);
            Assert.IsTrue(header.Font.Bold);
            Assert.AreEqual(14f, header.Font.SizeInPoints, 0.01f);
            Assert.IsFalse(summary.GetCell(1, 0).Font.Bold);

            XLCell anchor = summary.GetCell(3, 0);
            Assert.IsTrue(anchor.IsSpaned);
            Assert.IsTrue(anchor.IsAnchor);
            Assert.AreEqual(1, anchor.SpanedRows);
            Assert.AreEqual(2, anchor.SpanedColumns);
            Assert.IsNotNull(summary.MergedCells.Find(4, 2));
            Assert.IsNull(summary.MergedCells.Find(5, 0));
        }

        [Test]
        public void ReadsWorkbookAndSheetNamedRanges()
        {
            XLWorkbook book = XLWorkbook.FromFile(_file, XLPopulateModes.MediumModeNoPopulate);

            Assert.AreEqual(1, book.NameRanges.Count);
            XLNamedRange totals = book.NameRanges[0];
            Assert.AreEqual("Totals", totals.Name);
            Assert.AreEqual(1, totals.Count);
            Assert.AreEqual(0, totals[0].SheetIndex);
            Assert.AreEqual(new[] { 1, 1, 4, 1 }, new[] { totals[0].TopLeftRow, totals[0].TopLeftColumn, totals[0].BottomRightRow, totals[0].BottomRightColumn });

            XLNamedRanges local = book.WorkSheets[1].NamedRanges;
            Assert.AreEqual(1, local.Count);
            Assert.AreEqual("Values", local[0].Name);
            Assert.AreEqual(1, local[0][0].SheetIndex);
            Assert.AreEqual(2, local[0][0].BottomRightRow);

            // Cells are not populated in this mode.
            Assert.IsNull(book.WorkSheets[0].GetCell(0, 0));
        }

        [Test]
        public void RejectsAFileThatIsNoCompoundDocument()
        {
            string file = Path.Combine(Path.GetTempPath(), "xlsharp-" + Guid.NewGuid().ToString("N") + ".xls");
            File.WriteAllText(file, "Region,Total\nNorth,1234.5\n");
            try
            {
                Assert.Catch<Exception>(() => XLWorkbook.FromFile(file, XLPopulateModes.All));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
