/*
 * Placeholder for unmapped token types, with no data and zero length.
 */
namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaUnsupported : FormulaBase
    {
        public FormulaUnsupported(XLFormulas type) : base(null, type, 0, 0)
        { }
    }
}
