/*
 * Builds a one-sheet FpSpread for each test, converts it to HTML, and inspects either the HTML
 * text or the result's row range. Paged tests must call BuildPageIndexes before Convert is given
 * page indexes. The other tests call the static Convert on a cell range and need no page setup.
 */
using System;
using System.Text.RegularExpressions;
using NUnit.Framework;
using FarPoint.Win.Spread;
using Agora.Common.Spread.HTML;
using Agora.Common.Spread.HTML.Options;
using Agora.Common.Spread.Results;

namespace Agora.Common.Spread.Tests
{
    // Edge cases of the HTML conversion: sheet selection, paging, the corner header and long text.
    [TestFixture]
    public class SpreadToHTMLEdgeCaseTests
    {
        /// <summary>
        /// Column 0 of each row holds Row plus its index, so a page's HTML shows which rows it
        /// holds. The sheet is handed back so a test can change it after the converter has it.
        /// </summary>
        private static SpreadToHTML Converter(int rows, int columns, out SheetView sheet)
        {
            FpSpread spread = new FpSpread();
            sheet = new SheetView();
            sheet.RowCount = rows;
            sheet.ColumnCount = columns;
            for (int r = 0; r < rows; r++)
                sheet.Cells[r, 0].Value = "Row" + r;
            spread.Sheets.Add(sheet);
            SpreadToHTML converter = new SpreadToHTML();
            converter.SetSpread(spread);
            return converter;
        }

        /// <summary>
        /// StartRow and StartColumn keep their default of 0, and a ColumnBreak of 10 keeps the few
        /// columns of these sheets on one column page.
        /// </summary>
        private static SpreadPagingOptions Paging(int endRow, int endColumn, int rowBreak)
        {
            SpreadPagingOptions paging = new SpreadPagingOptions();
            paging.EndRow = endRow;
            paging.EndColumn = endColumn;
            paging.RowBreak = rowBreak;
            paging.ColumnBreak = 10;
            return paging;
        }

        [Test]
        public void SelectingASheetPastTheLastIsRefused()
        {
            SheetView sheet;
            SpreadToHTML converter = Converter(2, 2, out sheet);
            // The spread has only one sheet, so index 1 is past the end.
            Assert.Throws<IndexOutOfRangeException>(() => converter.SelectedSheet = 1);
        }

        [Test]
        public void RowsAfterTheLastPageBreakGetAPage()
        {
            SheetView sheet;
            SpreadToHTML converter = Converter(6, 2, out sheet);
            // The break sends the rows onto more than one page, and the second page must still
            // carry Row5, the final row.
            sheet.Rows[3].PageBreak = true;
            Assert.IsTrue(converter.BuildPageIndexes(Paging(5, 1, 10)).Success);

            HTMLConvertResult last = converter.Convert(new SpreadToHTMLOptions(), 1, 0);
            Assert.IsTrue(last.Success, last.ErrorMessage);
            StringAssert.Contains("Row5", last.HTMLBuffer);
        }

        [Test]
        public void PagesOfAFullRangeDoNotOverlap()
        {
            // Rows 0 to 10 at 5 a page: 0-4, 5-9 and 10.
            SheetView sheet;
            SpreadToHTML converter = Converter(11, 2, out sheet);
            SpreadPagingOptions paging = Paging(10, 1, 5);
            // Set so that only RowBreak decides where the pages split.
            paging.IgnorePageBreaks = true;
            Assert.IsTrue(converter.BuildPageIndexes(paging).Success);

            HTMLConvertResult last = converter.Convert(new SpreadToHTMLOptions(), 2, 0);
            Assert.IsTrue(last.Success, last.ErrorMessage);
            // The third page starts at row 10 and holds only that row; overlapping pages would
            // give a different start or count.
            Assert.AreEqual(10, last.RowStart);
            Assert.AreEqual(1, last.RowCount);
        }

        [Test]
        public void TheCornerHeaderStaysWhenColumnZeroIsHidden()
        {
            SheetView sheet;
            SpreadToHTML converter = Converter(2, 3, out sheet);
            sheet.Columns[0].Visible = false;
            SpreadToHTMLOptions options = new SpreadToHTMLOptions();
            options.ShowColumnHeaders = true;
            options.ShowRowHeaders = true;
            HTMLConvertResult result = SpreadToHTML.Convert(sheet, options, 0, 0, 1, 2);
            Assert.IsTrue(result.Success, result.ErrorMessage);

            // Non-greedy and Singleline, so each match is one whole row even across line breaks;
            // match 0 is the column header row.
            MatchCollection rows = Regex.Matches(result.HTMLBuffer, "<tr.*?</tr>", RegexOptions.Singleline);
            // The header row, with its corner cell, must have as many cells as a data row with its
            // row header, so hiding column 0 must not drop the corner.
            Assert.AreEqual(Regex.Matches(rows[1].Value, "<td").Count, Regex.Matches(rows[0].Value, "<td").Count);
        }

        [Test]
        public void LongTextDoesNotSpanOverAFilledCell()
        {
            SheetView sheet;
            SpreadToHTML converter = Converter(1, 4, out sheet);
            // Thirty characters overflow column 0. Column 1 is empty but column 2 is filled, so
            // the span may cover only columns 0 and 1, which gives colspan=2.
            sheet.Cells[0, 0].Value = new string('W', 30);
            sheet.Cells[0, 2].Value = "Kept";
            SpreadToHTMLOptions options = new SpreadToHTMLOptions();
            options.AutoMergeOptions = SpreadToHTMLAutoMergeOptions.MergeCells;
            HTMLConvertResult result = SpreadToHTML.Convert(sheet, options, 0, 0, 0, 3);
            Assert.IsTrue(result.Success, result.ErrorMessage);
            StringAssert.Contains("colspan=2", result.HTMLBuffer);
            StringAssert.Contains("Kept", result.HTMLBuffer);
        }
    }
}
