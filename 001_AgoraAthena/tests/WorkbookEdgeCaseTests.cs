/*
 * Checks edge cases of a plain workbook through public calls and asserted results: references and
 * ranges after rows or columns are removed or inserted on the same or another sheet, named ranges
 * inside removed rows, Trim, CopyRange into uneven destinations, sheet-wide formats and merges,
 * and prompts and image borders across repeated saves. It also steps the AthenaManager cache by
 * reflection and tests the JSON and border width helpers of the web render. Rows and columns are
 * zero-based, and GetCellAt takes row then column.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Reflection;
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;
using Agora.Athena.Render.Web;
using Agora.Common.Calculon;
using NUnit.Framework;

namespace Agora.Athena.Tests
{
    /// <summary>
    /// Edge cases that a plain workbook shows: references and ranges across removed or
    /// inserted rows and other sheets, sheet edits, formats, saved prompts and images, the
    /// workbook cache, and the JSON the web render writes.
    /// </summary>
    [TestFixture]
    public class WorkbookEdgeCaseTests
    {
        /// <summary>
        /// Each test gets its own book, with A1 to A6 holding 1 to 6 for the asserts to use as
        /// known values.
        /// </summary>
        private static AthenaWorkbook NewBook(out AthenaWorksheet sheet)
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "user", "pwd");
            sheet = wb.GetSheetAt(0);
            for (int r = 1; r <= 6; r++)
            {
                sheet.SetFormulaAt("A" + r, r.ToString());
            }
            return wb;
        }

        [Test]
        public void RemovingRowsFlagsOnlyTheReferencesIntoThem()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);
            sheet.SetFormulaAt("B1", "=A3");
            sheet.SetFormulaAt("C1", "=A5");

            // A saved book, as the host keeps it: rows 2 and 3 go.
            AthenaWorkbook loaded = AthenaWorkbook.FromBytes(wb.ToBytes(), "user", "pwd");
            AthenaWorksheet ls = loaded.GetSheetAt(0);
            // RemoveRows takes a first row and a count, so (1, 2) drops rows 2 and 3; B1 pointed
            // at A3 and turns into #REF!, while C1's target A5 moves up and still reads 5.
            ls.RemoveRows(1, 2);

            Assert.AreEqual("#REF!", ls.GetCellAt(0, 1).GetDisplay());
            Assert.AreEqual(ErrorType.None, ls.GetCellAt(0, 2).ErrorType);
            Assert.AreEqual(5.0, ls.GetCellAt(0, 2).GetNumber());
        }

        [Test]
        public void AReferenceToAnotherSheetFollowsThatSheet()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);
            AthenaWorksheet data = wb.AddSheet("Data", 10, 4);
            data.SetFormulaAt("A3", "7");
            sheet.SetFormulaAt("B1", "=Data!A3");

            // Removing row 3 of the formula's own sheet leaves Data!A3 alone, so B1 still reads 7;
            // the same removal on Data deletes the referenced cell and gives #REF!.
            sheet.RemoveRows(2, 1);
            Assert.AreEqual(ErrorType.None, sheet.GetCellAt(0, 1).ErrorType);
            Assert.AreEqual(7.0, sheet.GetCellAt(0, 1).GetNumber());

            data.RemoveRows(2, 1);
            Assert.AreEqual("#REF!", sheet.GetCellAt(0, 1).GetDisplay());
        }

        [Test]
        public void ARangeOnAnotherSheetRecalculatesWhenItsCellsChange()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);
            AthenaWorksheet data = wb.AddSheet("Data", 10, 4);
            data.SetFormulaAt("A1", "1");
            data.SetFormulaAt("A2", "2");
            sheet.SetFormulaAt("B1", "=SUM(Data!A1:A2)");
            Assert.AreEqual(3.0, sheet.GetCellAt(0, 1).GetNumber());

            // No Recalculate call follows: the range on Data is expected to give 10 + 2 = 12 at
            // the next read.
            data.SetFormulaAt("A1", "10");
            Assert.AreEqual(12.0, sheet.GetCellAt(0, 1).GetNumber());
        }

        [Test]
        public void ARangeOnAnotherSheetFollowsThatSheetsRows()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);
            AthenaWorksheet data = wb.AddSheet("Data", 10, 4);
            data.SetFormulaAt("A3", "1");
            data.SetFormulaAt("A4", "2");
            sheet.SetFormulaAt("B1", "=SUM(Data!A3:A4)");

            // Removing rows 3 and 4 here must not move the range on Data; the same removal on Data
            // takes out both of its rows and gives #REF!.
            sheet.RemoveRows(2, 2);
            Assert.AreEqual(3.0, sheet.GetCellAt(0, 1).GetNumber());

            data.RemoveRows(2, 2);
            Assert.AreEqual("#REF!", sheet.GetCellAt(0, 1).GetDisplay());
        }

        [Test]
        public void ARangeInsideSeveralRemovedColumnsIsAReferenceError()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);
            sheet.SetFormulaAt("C1", "1");
            sheet.SetFormulaAt("C2", "2");
            sheet.SetFormulaAt("A8", "=SUM(C1:C2)");

            // RemoveColumns(1, 2) drops columns B and C, so C1:C2 lies wholly inside them; A8 is
            // row 7, column 0.
            sheet.RemoveColumns(1, 2);
            Assert.AreEqual("#REF!", sheet.GetCellAt(7, 0).GetDisplay());
        }

        [Test]
        public void EveryRowInsertedIntoARangeIsTracked()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);
            sheet.SetFormulaAt("B1", "=SUM(A1:A3)");
            Assert.AreEqual(6.0, sheet.GetCellAt(0, 1).GetNumber());

            // Two rows inserted at row 2 push A2 and A3 down to A4 and A5, so the range becomes
            // A1:A5 and still sums to 6; the new A3 lies inside it, so setting it to 10 gives 16.
            sheet.InsertRows(1, 2);
            Assert.AreEqual(6.0, sheet.GetCellAt(0, 1).GetNumber());
            sheet.SetFormulaAt("A3", "10");
            Assert.AreEqual(16.0, sheet.GetCellAt(0, 1).GetNumber());
        }

        [Test]
        public void RemovingRowsDropsTheNamedRangesInsideThem()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);
            // Middle covers rows 2 and 3 of column A, exactly the rows removed next, so the name
            // is expected to disappear.
            wb.AddNamedRange("Middle", new[] { new AthenaRange(sheet.SheetID, 2, 0, 3, 0) });

            sheet.RemoveRows(2, 2);
            Assert.IsFalse(wb.ContainsNamedRange("Middle"));
        }

        [Test]
        public void TrimKeepsTheWidestRow()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 6, "user", "pwd");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            sheet.SetFormulaAt("D1", "4");
            sheet.SetFormulaAt("A3", "1");

            // D1 makes the widest row four columns and A3 makes the last used row the third, so
            // Trim is expected to leave 3 rows by 4 columns with D1's value intact.
            sheet.Trim();
            Assert.AreEqual(3, sheet.RowCount);
            Assert.AreEqual(4, sheet.ColumnCount);
            Assert.AreEqual(4.0, sheet.GetCellAt(0, 3).GetNumber());
        }

        [Test]
        public void ACopyFillsEveryWholeDestinationAfterAnUnevenOne()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);

            // C1:C3 does not hold A1:A2 whole and gets one copy; D1:D4 gets two.
            sheet.CopyRange(new AthenaRange(sheet.SheetID, 0, 0, 1, 0), new[] {
                new AthenaRange(sheet.SheetID, 0, 2, 2, 2), new AthenaRange(sheet.SheetID, 0, 3, 3, 3) });
            // (2, 3) and (3, 3) are D3 and D4, where the second whole copy of A1:A2 puts 1 and 2.
            Assert.AreEqual(1.0, sheet.GetCellAt(2, 3).GetNumber());
            Assert.AreEqual(2.0, sheet.GetCellAt(3, 3).GetNumber());
        }

        [Test]
        public void AFormatForTheWholeSheetGoesOnEveryRow()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);

            // Row and column -1 ask for the whole sheet; row 4, one of NewBook's filled rows, is
            // expected to carry the format the list finds for 0.00.
            wb.FormatManager.SetFormat(-1, -1, "0.00", sheet);
            Assert.AreEqual(wb.FormatManager.Formats.Find("0.00"), sheet.GetRowAt(4).Format);
        }

        [Test]
        public void TwoCellsMergedAreShownMerged()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);

            // Each cell's style index is looked up in the workbook's style list, where IsMerged is
            // expected to be set for both merges.
            wb.FormatManager.SetMerged(0, 1, 2, 1, sheet);
            wb.FormatManager.SetMerged(0, 2, 1, 2, sheet);
            Assert.IsTrue(wb.FormatManager.Styles[sheet.GetCellAt(0, 1).Style].IsMerged);
            Assert.IsTrue(wb.FormatManager.Styles[sheet.GetCellAt(0, 2).Style].IsMerged);
        }

        [Test]
        public void APromptSavedTwiceKeepsTheCellsThatUseIt()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "user", "pwd");
            AthenaPrompt prompt = new AthenaPrompt(wb, wb);
            prompt.Code = "Region";
            prompt.CurrentValueFrom = "North";
            wb.AddPrompt(prompt);
            wb.GetSheetAt(0).SetFormulaAt("A1", "=Region");

            // After two round trips through ToBytes and FromBytes, the prompt is still expected to
            // count the one cell, A1, that reads it.
            AthenaWorkbook loaded = AthenaWorkbook.FromBytes(wb.ToBytes(), "user", "pwd");
            AthenaWorkbook again = AthenaWorkbook.FromBytes(loaded.ToBytes(), "user", "pwd");
            Assert.AreEqual(1, again.GetPromptAt(0).PresedentCount);
        }

        [Test]
        public void AnImageBorderSurvivesTwoSaves()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "user", "pwd");
            AthenaImage image = new AthenaImage(new Bitmap(4, 4), 10, 10);
            image.SetBorder(new AthenaBorder(AthenaBorderStyles.Solid, AthenaBorderWidths.Thick, Color.Red));
            wb.GetSheetAt(0).AddImage(image);

            // Each loaded sheet is read (its cells first) before its image is asked for.
            AthenaWorkbook loaded = AthenaWorkbook.FromBytes(wb.ToBytes(), "user", "pwd");
            loaded.GetSheetAt(0).GetCellAt(0, 0);
            Assert.IsTrue(loaded.GetSheetAt(0).GetImageAt(0).HasBorder);
            AthenaWorkbook again = AthenaWorkbook.FromBytes(loaded.ToBytes(), "user", "pwd");
            again.GetSheetAt(0).GetCellAt(0, 0);
            // The Thick width set before the first save is expected to hold after the second.
            Assert.AreEqual(AthenaBorderWidths.Thick, again.GetSheetAt(0).GetImageAt(0).Border.Width);
        }

        [TestCase(true)]
        [TestCase(false)]
        public void ACompressedCacheEntryIsNotCompressedAgain(bool serialize)
        {
            AthenaManager manager = AthenaManager.Instance;
            manager.AllowSerialization = serialize;
            manager.AllowCompression = true;
            manager.IterationsUntilSerialize = 1;
            manager.IterationsUntilCompress = 1;
            // int.MaxValue keeps the entry from reaching the disk step, so only serialisation,
            // when allowed, and compression take part.
            manager.IterationsUntilToDisk = int.MaxValue;

            AthenaWorksheet sheet;
            manager.Add("cache_" + serialize, NewBook(out sheet));
            try
            {
                // Sweeps run here one by one, each on an entry idle long enough for any step.
                IDictionary store = (IDictionary)typeof(AthenaManager).GetField("_dataStore", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(manager);
                MethodInfo check = typeof(AthenaManager).GetMethod("CheckEntry", BindingFlags.NonPublic | BindingFlags.Instance);
                lock (store)
                {
                    object entry = store["cache_" + serialize];
                    FieldInfo idle = entry.GetType().GetField("IdleTime");
                    // Four calls, each with IdleTime set to 5, give every step a turn and bring an
                    // already compressed entry back to the compress step.
                    for (int n = 0; n < 4; n++)
                    {
                        idle.SetValue(entry, 5);
                        check.Invoke(manager, new object[] { entry });
                    }
                }

                // A5 holds 5 in NewBook; reading it through Get shows the entry survived the steps
                // for both settings of AllowSerialization.
                Assert.AreEqual(5.0, manager.Get("cache_" + serialize, "user", "pwd").GetSheetAt(0).GetCellAt(4, 0).GetNumber());
            }
            finally
            {
                manager.Remove("cache_" + serialize);
            }
        }

        [Test]
        public void JsonWritesNumbersAndNestedObjectsRaw()
        {
            HTMLHelper html = new HTMLHelper(false, null);

            // JSONObjectKey is expected to write the values -5, 0.0 and a nested object without
            // quotes, as JSON numbers and objects.
            StringAssert.Contains("\"a\":-5", html.JSONObjectKey(0, "a", "-5", false, false));
            StringAssert.Contains("\"a\":0.0", html.JSONObjectKey(0, "a", "0.0", false, false));
            StringAssert.Contains("\"a\":{\"b\":{\"c\":1}}", html.JSONObjectKey(0, "a", "{\"b\":{\"c\":1}}", false, false));
        }

        [Test]
        public void BorderWidthsComeBackFromHtml()
        {
            AthenaTypesToHTML types = new AthenaTypesToHTML();
            foreach (AthenaBorderWidths width in new[] { AthenaBorderWidths.Thin, AthenaBorderWidths.Medium, AthenaBorderWidths.Thick })
            {
                // Each width, turned into its HTML form and back, must give the same width.
                Assert.AreEqual(width, types.BorderWidthHTMLToAthenaBorderWidth(types.AthenaBorderWidthToHTML(width)));
            }
        }
    }
}
