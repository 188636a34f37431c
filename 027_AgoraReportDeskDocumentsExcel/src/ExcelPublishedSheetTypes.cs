/*
 * Lists the kinds of published Excel items, including archived ones; members take values 0 to 6 in
 * declaration order.
 */
namespace Agora.ReportDesk.Documents.Excel
{
    public enum ExcelPublishedSheetTypes
    {
        Workbook,
        Worksheet,
        NamedRange,
        Archives,
        Archive,
        ArchivedSheet,
        ArchivedNamedRange
    }
}
