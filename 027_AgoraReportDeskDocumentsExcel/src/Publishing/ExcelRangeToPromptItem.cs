/*
 * A plain data holder for one Excel cell or range used as a prompt item. It has public fields and
 * no behavior, so callers set and read each field directly.
 */
namespace Agora.ReportDesk.Documents.Excel.Publishing
{
    internal class ExcelRangeToPromptItem
    {
        public bool IsGlobal;
        public string SheetName;
        public string Name;
        public string Title;
        public bool IsRange;
        public string CellReferenceFrom;
        public string CellReferenceTo;
        public string CellValueFrom;
        public string CellValueTo;
        public bool IsEnabled;
    }
}
