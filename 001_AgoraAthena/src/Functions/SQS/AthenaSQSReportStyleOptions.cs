/*
 * Style parts a report can apply. Each value is a distinct power of two, so several can be
 * combined with bitwise OR, and ApplyNone (zero) means nothing is applied.
 */
namespace Agora.Athena.Functions.SQS
{
    public enum AthenaSQSReportStyleOptions
    {
        ApplyNone = 0x0000,
        ApplyNumberFormat = 0x0001,
        ApplyPatternFormat = 0x0002,
        ApplyFontFormat = 0x0004,
        ApplyWidthFormat = 0x0008,
        ApplyAlignmentFormat = 0x0010,
        ApplyBorderFormat = 0x0020
    }
}
