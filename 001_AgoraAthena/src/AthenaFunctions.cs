/*
 * Resolves a text cell reference to a cell. The reference is parsed into an optional sheet name
 * plus a column and row, then looked up on the named sheet through the provider, or else on the
 * given sheet.
 */
using System;
using Agora.Athena.Datasources;
using Agora.Common.Calculon;

namespace Agora.Athena
{
    public class AthenaFunctions
    {
        public static AthenaCell ToCell(string reference, AthenaWorksheet sheet)
        {
            int c, r, rAbs, cAbs;
            string sheetName;

            // If the parser rejects the reference, this throws rather than returning null.
            if (!Agora.Common.ExcelNumberFormat.ExcelFunctions.TryResolveCellReference(reference, out sheetName, out c, out r, out cAbs, out rAbs))
            {
                throw new Exception("Invalid Cell Reference");
            }

            if (sheetName.Length > 0)
            {
                return sheet.WorksheetProvider.GetSheet(sheetName).GetCellAt(c, r);
            }
            else
            {
                return sheet.GetCellAt(c, r);
            }
        }
    }
}
