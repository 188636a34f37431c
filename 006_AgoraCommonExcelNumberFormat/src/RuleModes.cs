/*
 * Internal enum listing six rule modes, from sign tests to text and defined.
 */
namespace Agora.Common.ExcelNumberFormat
{
    internal enum RuleModes
    {
        LessThanZero,
        GreaterThanZero,
        GreaterThanEqualToZero,
        Default,
        AString,
        Defined
    }
}
