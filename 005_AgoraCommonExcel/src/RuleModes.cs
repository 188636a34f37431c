/*
 * Which values a format section accepts: sign tests, text, everything, or a bracketed comparison.
 */
namespace Agora.Common.Excel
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
