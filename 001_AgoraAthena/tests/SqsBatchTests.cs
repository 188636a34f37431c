using Agora.Athena.Datasources;
using NUnit.Framework;

namespace Agora.Athena.Tests
{
    /// <summary>
    /// Several SQSLINK cells of one recalculation go to the engine in one batch.
    /// </summary>
    public partial class SqsQueryTests
    {
        [Test]
        public void ThreeSqsLinkCellsOfOneRecalculationEachGetTheirOwnResult()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "ANNA", "secret1");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            string[] codes = { "C003", "C001", "C002" };
            for (int row = 0; row < codes.Length; row++)
            {
                sheet.SetFormulaAt("A" + (row + 1), codes[row]);
                sheet.SetFormulaAt("B" + (row + 1), "=SQSLINK(\"SET QUERYMODE DETAIL_REPORT SELECT [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER] WHERE [Vision.SA_CUSTOMER.CUST_CODE] = '\"&A" + (row + 1) + "&\"'\")");
            }
            string[] names = { "Cedar Works", "Alder Trading", "Birch Supplies" };
            // Read one at a time, each query runs on its own; recalculated, the three cells'
            // queries are collected first and go to the engine in one batch.
            Assert.AreEqual(names, _session.Dismissing(() => new[] { sheet.GetCellAt(0, 1).GetString(), sheet.GetCellAt(1, 1).GetString(), sheet.GetCellAt(2, 1).GetString() }));
            Assert.AreEqual(names, _session.Dismissing(() => { wb.Recalculate(); return new[] { sheet.GetCellAt(0, 1).GetString(), sheet.GetCellAt(1, 1).GetString(), sheet.GetCellAt(2, 1).GetString() }; }));
        }

        [Test]
        public void SqsLinkCellsOnOneRowOfATableShareOneQueryAndEachGetsItsColumn()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "ANNA", "secret1");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            string[] columns = { "CUST_NAME", "REGION", "CUST_CODE" };
            sheet.SetFormulaAt("A1", "C001");
            for (int row = 0; row < columns.Length; row++)
                sheet.SetFormulaAt("B" + (row + 1), "=SQSLINK(\"SET QUERYMODE DETAIL_REPORT SELECT [Vision.SA_CUSTOMER." + columns[row] + "] FROM [Vision.SA_CUSTOMER] WHERE [Vision.SA_CUSTOMER.CUST_CODE] = '\"&$A$1&\"' \")");
            string[] values = { "Alder Trading", "NORTH", "C001" };
            Assert.AreEqual(values, _session.Dismissing(() => new[] { sheet.GetCellAt(0, 1).GetString(), sheet.GetCellAt(1, 1).GetString(), sheet.GetCellAt(2, 1).GetString() }));
            // Recalculated, the three queries share their from clause and go as one statement.
            Assert.AreEqual(values, _session.Dismissing(() => { wb.Recalculate(); return new[] { sheet.GetCellAt(0, 1).GetString(), sheet.GetCellAt(1, 1).GetString(), sheet.GetCellAt(2, 1).GetString() }; }));
        }
    }
}
