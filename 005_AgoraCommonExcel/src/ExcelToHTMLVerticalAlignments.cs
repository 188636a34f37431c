/*
 * Three vertical alignment choices: top, center or bottom.
 */
namespace Agora.Common.Excel
{
    public enum ExcelToHTMLVerticalAlignments
    {
        Top,
        Center,
        Bottom
    }
}
