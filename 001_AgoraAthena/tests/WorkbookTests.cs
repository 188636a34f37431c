using System;
using System.IO;
using Agora.Athena.Datasources;
using Agora.Athena.Render.Web;
using NUnit.Framework;

namespace Agora.Athena.Tests
{
    /// <summary>
    /// The workbook jobs as the host (025's AthenaDocumentHandler) joins them: build, recalculate,
    /// save and load, render to HTML, undo.
    /// </summary>
    [TestFixture]
    public class WorkbookTests
    {
        private static AthenaWorkbook NewBook(out AthenaWorksheet sheet)
        {
            AthenaWorkbook wb = new AthenaWorkbook(20, 6, "user", "pwd");
            sheet = wb.GetSheetAt(0);
            sheet.SetFormulaAt("A1", "2");
            sheet.SetFormulaAt("A2", "3");
            sheet.SetFormulaAt("A3", "=A1*A2+1");
            sheet.SetFormulaAt("B1", "=SHEETNAME()");
            sheet.SetFormulaAt("B2", "=TEXT(A3,\"0.00\")");
            wb.Recalculate();
            return wb;
        }

        [Test]
        public void BuildsValuesAndFormulasAndRecalculates()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);

            Assert.AreEqual(7.0, sheet.GetCellAt(2, 0).GetNumber());
            Assert.AreEqual(sheet.Name, sheet.GetCellAt(0, 1).GetString());
            Assert.AreEqual("7.00", sheet.GetCellAt(1, 1).GetString());

            sheet.SetFormulaAt("A1", "10");
            wb.Recalculate();
            Assert.AreEqual(31.0, sheet.GetCellAt(2, 0).GetNumber());
            Assert.AreEqual("31.00", sheet.GetCellAt(1, 1).GetString());
        }

        [Test]
        public void SavesAndLoadsTheWorkbook()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);
            string file = Path.Combine(Path.GetTempPath(), "athena_" + Guid.NewGuid().ToString("N") + ".ath");
            try
            {
                wb.SaveAs(file);
                AthenaWorkbook loaded = AthenaWorkbook.FromFile(file, "user", "pwd");
                AthenaWorksheet ls = loaded.GetSheetAt(0);

                Assert.AreEqual(sheet.Name, ls.Name);
                Assert.AreEqual(sheet.GetCellAt(2, 0).Formula, ls.GetCellAt(2, 0).Formula);
                Assert.AreEqual(7.0, ls.GetCellAt(2, 0).GetNumber());
                Assert.AreEqual("7.00", ls.GetCellAt(1, 1).GetString());

                // The loaded book is live: its formulas follow a new value.
                ls.SetFormulaAt("A2", "4");
                loaded.Recalculate();
                Assert.AreEqual(9.0, ls.GetCellAt(2, 0).GetNumber());
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Test]
        public void RendersASheetToHtml()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);

            string html = new AthenaWebRender(false, true, true, 0, true, false, 0).SheetPageToHTML(wb, sheet.SheetID, "1", 0, 0);

            StringAssert.Contains("7.00", html);
            StringAssert.Contains(sheet.Name, html);
            // The print toolbar takes its words from the Langs resources.
            StringAssert.Contains("Suggested print settings", html);

            // The live page carries each formula cell to the client in its Calculon JSON.
            string live = new AthenaWebRender(false, true, true, 0).SheetPageToHTML(wb, sheet.SheetID, "1", 0, 0);
            StringAssert.Contains("\"For\":\"" + sheet.GetCellAt(2, 0).Formula + "\"", live);
        }

        [Test]
        public void UndoesAndRedoesAnEdit()
        {
            AthenaWorksheet sheet;
            AthenaWorkbook wb = NewBook(out sheet);

            // The host renders the sheet before the user edits it.
            new AthenaWebRender(false, true, true, 0).SheetPageToHTML(wb, sheet.SheetID, "1", 0, 0);

            // One edit step: the new value and the recalculation of the cell that depends on it,
            // read (as a render reads it) while the step is logged.
            wb.UndoManager.StartLoggingUndos("Edit A1");
            sheet.SetFormulaAt("A1", "5");
            Assert.AreEqual(16.0, sheet.GetCellAt(2, 0).GetNumber());
            wb.UndoManager.EndLoggingUndos();
            Assert.IsTrue(wb.UndoManager.CanUndo);
            Assert.AreEqual("Edit A1", wb.UndoManager.UndoDescription);

            wb.UndoManager.Undo();
            Assert.AreEqual("2", sheet.GetCellAt(0, 0).Formula);
            Assert.AreEqual(2.0, sheet.GetCellAt(0, 0).GetNumber());
            Assert.AreEqual(7.0, sheet.GetCellAt(2, 0).GetNumber());
            Assert.IsFalse(wb.UndoManager.CanUndo);

            wb.UndoManager.Redo();
            Assert.AreEqual("5", sheet.GetCellAt(0, 0).Formula);
            Assert.AreEqual(16.0, sheet.GetCellAt(2, 0).GetNumber());
        }
    }
}
