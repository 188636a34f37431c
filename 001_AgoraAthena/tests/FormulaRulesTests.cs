/*
 * Builds a fresh ten-by-four workbook in each test and asserts what comes back: how formula errors
 * show their code and are counted by ScanForErrors, how a named range feeds a SUM and follows an
 * edit, that FromBytes rejects a stream holding another version string, and that a prompt value
 * changed after a save and load reaches its formula once FireUpdated runs.
 */
using System;
using System.IO;
using Agora.Athena.Datasources;
using Agora.Athena.Logging;
using Agora.Common.Calculon;
using NUnit.Framework;

namespace Agora.Athena.Tests
{
    /// <summary>
    /// The rules the workbook jobs rest on: formula errors, named ranges and the file check.
    /// </summary>
    [TestFixture]
    public class FormulaRulesTests
    {
        [Test]
        public void FormulaErrorsShowTheirCodeAndAreScanned()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "user", "pwd");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            // A1 divides by zero, A2 calls an unknown function and A3 gives SHEETNAME two
            // parameters; A4 is a plain number, the one cell that must stay error-free.
            sheet.SetFormulaAt("A1", "=1/0");
            sheet.SetFormulaAt("A2", "=NOSUCHFUNCTION(1)");
            sheet.SetFormulaAt("A3", "=SHEETNAME(1,2)");
            sheet.SetFormulaAt("A4", "5");

            Assert.AreEqual("#DIV/0!", sheet.GetCellAt(0, 0).GetDisplay());
            Assert.AreEqual(ErrorType.DivisionByZero, sheet.GetCellAt(0, 0).ErrorType);
            Assert.AreEqual("#NAME?", sheet.GetCellAt(1, 0).GetDisplay());
            Assert.AreEqual(ErrorType.Name, sheet.GetCellAt(1, 0).ErrorType);
            // An Athena function given too many parameters refuses them.
            Assert.AreEqual("#NAME?", sheet.GetCellAt(2, 0).GetDisplay());
            Assert.AreEqual(ErrorType.None, sheet.GetCellAt(3, 0).ErrorType);

            AthenaLogger logger = new AthenaLogger();
            // Three errored cells and one plain number are expected to give exactly three logger
            // entries.
            wb.ScanForErrors(logger);
            Assert.AreEqual(3, logger.Count);
        }

        [Test]
        public void NamedRangesFeedFormulas()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "user", "pwd");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            sheet.SetFormulaAt("A1", "1");
            sheet.SetFormulaAt("A2", "2");
            sheet.SetFormulaAt("A3", "4");
            // AthenaRange here takes sheet, first row, first column, last row and last column, so
            // (0, 0, 2, 0) is A1:A3 and B1 sums 1 + 2 + 4 = 7.
            wb.AddNamedRange("Amounts", new[] { new AthenaRange(sheet.SheetID, 0, 0, 2, 0) });
            sheet.SetFormulaAt("B1", "=SUM(Amounts)");

            Assert.IsTrue(wb.ContainsNamedRange("Amounts"));
            Assert.AreEqual(7.0, sheet.GetCellAt(0, 1).GetNumber());

            // No Recalculate call follows: raising A2 from 2 to 12 is expected to show 17 at the
            // next read.
            sheet.SetFormulaAt("A2", "12");
            Assert.AreEqual(17.0, sheet.GetCellAt(0, 1).GetNumber());
        }

        [Test]
        public void LoadRefusesAnotherFileVersion()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            // The stream holds only this length-prefixed version string and nothing after it, and
            // FromBytes is expected to throw with Invalid File Format.
            bw.Write("0.3.9");
            bw.Flush();

            Exception ex = Assert.Throws<Exception>(() => AthenaWorkbook.FromBytes(ms.ToArray(), "user", "pwd"));
            StringAssert.Contains("Invalid File Format", ex.Message);
        }

        [Test]
        public void UpdatedPromptRecalculatesTheCellsThatUseIt()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "user", "pwd");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            AthenaPrompt prompt = new AthenaPrompt(wb, wb);
            prompt.Code = "Region";
            prompt.IsRange = true;
            prompt.CurrentValueFrom = "North";
            prompt.CurrentValueTo = "South";
            wb.AddPrompt(prompt);
            sheet.SetFormulaAt("A1", "=Region&\"-\"&Region.to");
            Assert.AreEqual("North-South", sheet.GetCellAt(0, 0).GetString());

            // As 025's handler does: the published book is loaded from its bytes, then the
            // values of the query string go into its prompts.
            AthenaWorkbook loaded = AthenaWorkbook.FromBytes(wb.ToBytes(), "user", "pwd");
            Assert.AreEqual("North-South", loaded.GetSheetAt(0).GetCellAt(0, 0).GetString());
            // The read after FireUpdated is expected to show the new from value beside the
            // unchanged to value.
            loaded.GetPromptAt(0).CurrentValueFrom = "East";
            loaded.GetPromptAt(0).FireUpdated();
            Assert.AreEqual("East-South", loaded.GetSheetAt(0).GetCellAt(0, 0).GetString());
        }
    }
}
