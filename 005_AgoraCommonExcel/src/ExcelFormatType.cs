/*
 * Lists the kinds a format section can be classified as.
 */
namespace Agora.Common.Excel
{
    public enum ExcelFormatType
    {
        Unknown,
        Date,
        Number
    }
}
