/*
 * Tests SpreadToHTML against a small sheet built by MakeSpread: six rows by four columns, holding
 * an ampersand in a label, a number, and a yellow cell that spans two columns. Each test calls
 * SetSpread, then BuildPageIndexes with paging options, and calls Convert only after indexing
 * succeeds. The first test checks the HTML of the single page, and the second checks that an end
 * row past the sheet makes indexing fail with an error message.
 */
using System.Drawing;
using NUnit.Framework;
using FarPoint.Win.Spread;
using Agora.Common.Spread.HTML;
using Agora.Common.Spread.HTML.Options;
using Agora.Common.Spread.Results;

namespace Agora.Common.Spread.Tests
{
    [TestFixture]
    public class SpreadToHTMLTests
    {
        private static FpSpread MakeSpread()
        {
            FpSpread spread = new FpSpread();
            SheetView sheet = new SheetView();
            sheet.RowCount = 6;
            sheet.ColumnCount = 4;
            sheet.Cells[0, 0].Value = "Region";
            sheet.Cells[0, 1].Value = "Total";
            // The ampersand checks that cell text is escaped, which shows up as "North &amp;
            // South" in the output.
            sheet.Cells[1, 0].Value = "North & South";
            sheet.Cells[1, 1].Value = 1234.5;
            sheet.Cells[2, 0].Value = "Merged";
            sheet.Cells[2, 0].BackColor = Color.Yellow;
            // Row 2 spans from column 0 over two columns, which the HTML must show as colspan=2.
            sheet.AddSpanCell(2, 0, 1, 2);
            spread.Sheets.Add(sheet);
            return spread;
        }

        [Test]
        public void ConvertsAPageOfASheetToAnHtmlTable()
        {
            SpreadToHTML converter = new SpreadToHTML();
            converter.SetSpread(MakeSpread());

            SpreadPagingOptions paging = new SpreadPagingOptions();
            paging.EndRow = 5;
            paging.EndColumn = 3;
            // Breaks of ten rows and ten columns are larger than the 6 by 4 sheet, so the whole
            // sheet falls on one page.
            paging.RowBreak = 10;
            paging.ColumnBreak = 10;
            Assert.IsTrue(converter.BuildPageIndexes(paging).Success);

            SpreadToHTMLOptions options = new SpreadToHTMLOptions();
            options.ShowColumnHeaders = true;
            HTMLConvertResult result = converter.Convert(options, 0, 0);
            Assert.IsTrue(result.Success, result.ErrorMessage);
            StringAssert.Contains("North &amp; South", result.HTMLBuffer);
            StringAssert.Contains("1234.5", result.HTMLBuffer);
            StringAssert.Contains("colspan=2", result.HTMLBuffer);
            StringAssert.Contains("<table", result.HTMLBuffer);
            // Ten rows a page: the six rows of the sheet make one page.
            Assert.AreEqual(0, result.RowStart);
            Assert.AreEqual(6, result.RowCount);
        }

        [Test]
        public void RejectsPagingOptionsOutsideTheSheet()
        {
            SpreadToHTML converter = new SpreadToHTML();
            converter.SetSpread(MakeSpread());

            SpreadPagingOptions paging = new SpreadPagingOptions();
            // Row 50 lies past the six rows of the sheet, so BuildPageIndexes must fail rather
            // than trim the range.
            paging.EndRow = 50;
            paging.EndColumn = 3;
            paging.RowBreak = 10;
            paging.ColumnBreak = 10;
            HTMLConvertResult result = converter.BuildPageIndexes(paging);
            Assert.IsFalse(result.Success);
            StringAssert.Contains("Ending Row", result.ErrorMessage);
        }
    }
}
