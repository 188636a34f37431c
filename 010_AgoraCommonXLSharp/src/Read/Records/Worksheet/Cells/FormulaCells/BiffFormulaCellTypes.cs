/*
 * Numbers six kinds of formula cell; each plain kind is its shared twin plus three, e.g.
 * SharedStringFormula 0 + 3 = StringFormula 3.
 */
namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells {
    internal enum BiffFormulaCellTypes {
        SharedStringFormula = 0,
        SharedErrorFormula = 1,
        SharedNumberFormula = 2,
        StringFormula = 3,
        ErrorFormula = 4,
        NumberFormula = 5,
    }
}
