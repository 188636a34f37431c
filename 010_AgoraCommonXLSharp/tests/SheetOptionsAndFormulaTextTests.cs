using System;
using System.Globalization;
using System.IO;
using System.Threading;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NUnit.Framework;
using Agora.Common.XLSharp;

namespace Agora.Common.XLSharp.Tests
{
    /// <summary>
    /// A plain workbook's show-formulas option, note visibility and formula text.
    /// </summary>
    [TestFixture]
    public class SheetOptionsAndFormulaTextTests
    {
        private string _file;

        [OneTimeSetUp]
        public void WriteWorkbook()
        {
            _file = Path.Combine(Path.GetTempPath(), "xlsharp-options-" + Guid.NewGuid().ToString("N") + ".xls");
            HSSFWorkbook book = new HSSFWorkbook();
            ISheet plain = book.CreateSheet("Plain");
            ISheet formulas = book.CreateSheet("Formulas");
            formulas.DisplayFormulas = true;

            IRow row = plain.CreateRow(0);
            row.CreateCell(0).SetCellValue(3);
            row.CreateCell(1).SetCellValue(4);
            row.CreateCell(2).CellFormula = "FACT(A1)";
            row.CreateCell(3).CellFormula = "PRODUCT(A1:B1)";
            row.CreateCell(4).CellFormula = "A1*1.5";

            IDrawing drawing = plain.CreateDrawingPatriarch();
            IComment hidden = drawing.CreateCellComment(new HSSFClientAnchor(0, 0, 0, 0, 4, 1, 6, 4));
            hidden.String = new HSSFRichTextString("hidden note");
            row.GetCell(0).CellComment = hidden;
            IComment shown = drawing.CreateCellComment(new HSSFClientAnchor(0, 0, 0, 0, 4, 5, 6, 8));
            shown.String = new HSSFRichTextString("shown note");
            shown.Visible = true;
            row.GetCell(1).CellComment = shown;

            HSSFFormulaEvaluator.EvaluateAllFormulaCells(book);
            row.CreateCell(5).CellFormula = "SYD(A1,B1,5,1)";
            row.CreateCell(6).CellFormula = "LARGE(A1:B1,1)";
            row.CreateCell(7).CellFormula = "DATEDIF(A1,B1,\"d\")";
            using (FileStream stream = File.Create(_file))
                book.Write(stream);
        }

        [OneTimeTearDown]
        public void DeleteWorkbook()
        {
            if (_file != null && File.Exists(_file)) File.Delete(_file);
        }

        [Test]
        public void ShowFormulasFollowsTheSheetsDisplayOption()
        {
            XLWorkbook book = XLWorkbook.FromFile(_file, XLPopulateModes.All);

            Assert.IsFalse(book.WorkSheets[0].Settings.ShowFormulas);
            Assert.IsTrue(book.WorkSheets[1].Settings.ShowFormulas);
        }

        [Test]
        public void CommentVisibilityFollowsTheNotesShowFlag()
        {
            XLWorksheet sheet = XLWorkbook.FromFile(_file, XLPopulateModes.All).WorkSheets[0];

            Assert.AreEqual(2, sheet.CellComments.Count);
            foreach (XLDrawings.XLCellComment comment in sheet.CellComments)
                Assert.AreEqual(comment.Text == "shown note", comment.IsVisible, comment.Text);
        }

        [Test]
        public void FactorialAndProductFunctionsAreNamed()
        {
            XLWorksheet sheet = XLWorkbook.FromFile(_file, XLPopulateModes.All).WorkSheets[0];

            Assert.AreEqual("FACT(A1)", sheet.GetCell(0, 2).Formula.ToUpper());
            Assert.AreEqual("PRODUCT(A1:B1)", sheet.GetCell(0, 3).Formula.ToUpper());
        }

        [Test]
        public void FixedArgumentFunctionsReadAllTheirArguments()
        {
            XLWorksheet sheet = XLWorkbook.FromFile(_file, XLPopulateModes.All).WorkSheets[0];

            Assert.AreEqual("SYD(A1,B1,5,1)", sheet.GetCell(0, 5).Formula.ToUpper());
            Assert.AreEqual("LARGE(A1:B1,1)", sheet.GetCell(0, 6).Formula.ToUpper());
            Assert.AreEqual("DATEDIF(A1,B1,\"D\")", sheet.GetCell(0, 7).Formula.ToUpper());
        }

        [Test]
        public void DecimalConstantKeepsItsPointUnderACommaCulture()
        {
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            try
            {
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                XLWorksheet sheet = XLWorkbook.FromFile(_file, XLPopulateModes.All).WorkSheets[0];

                StringAssert.EndsWith("1.5", sheet.GetCell(0, 4).Formula);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }
    }
}
