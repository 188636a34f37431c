/*
 * Three delimiter choices: comma, semicolon or tab separated.
 */
namespace Agora.Common.Excel
{
    public enum ExcelToHTMLCVSDelimiters
    {
        CommaDelimited,
        SemiColonDelimited,
        TabDelimited
    }
}
