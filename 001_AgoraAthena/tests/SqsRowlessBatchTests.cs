/*
 * Runs an SQSLINK batch of three customer codes in which one code matches no row, placing the
 * rowless code first or second. Each case expects the found cells to get their names and the
 * rowless cell an empty string, on a first recalculation and again on a second.
 */
using Agora.Athena.Datasources;
using NUnit.Framework;

namespace Agora.Athena.Tests
{
    /// <summary>
    /// A recalculated SQSLINK batch in which one query finds no row.
    /// </summary>
    public partial class SqsQueryTests
    {
        [TestCase("C002", "C999", "C003", "Birch Supplies", "", "Cedar Works")]
        [TestCase("C999", "C002", "C003", "", "Birch Supplies", "Cedar Works")]
        public void ABatchWithARowlessQueryGivesTheFoundCellsTheirValuesAndRunsAgain(string code1, string code2, string code3, string name1, string name2, string name3)
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "ANNA", "secret1");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            string[] codes = { code1, code2, code3 };
            for (int row = 0; row < codes.Length; row++)
            {
                sheet.SetFormulaAt("A" + (row + 1), codes[row]);
                // Each B cell joins the code in the A cell of its own row into the query's WHERE
                // clause.
                sheet.SetFormulaAt("B" + (row + 1), "=SQSLINK(\"SET QUERYMODE DETAIL_REPORT SELECT [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER] WHERE [Vision.SA_CUSTOMER.CUST_CODE] = '\"&A" + (row + 1) + "&\"'\")");
            }
            // The first recalculation runs the three queries as one batch; the second runs them again.
            for (int run = 0; run < 2; run++)
                Assert.AreEqual(new[] { name1, name2, name3 }, _session.Dismissing(() => { wb.Recalculate(); return new[] { sheet.GetCellAt(0, 1).GetString(), sheet.GetCellAt(1, 1).GetString(), sheet.GetCellAt(2, 1).GetString() }; }), "recalculation " + (run + 1));
        }
    }
}
