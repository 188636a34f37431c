/*
 * Three horizontal alignment choices: left, center or right.
 */
namespace Agora.Common.Excel
{
    public enum ExcelToHTMLHorizontalAlignemnts
    {
        Left,
        Center,
        Right
    }
}
