/*
 * Holds the row and column counts at which publishing breaks pages, defaulting to 5000 rows and 20
 * columns unless settings supply values. Subclasses implement the serialization.
 */
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.Publishing
{
    public abstract class ReportDeskPublishingOptions
    {
        private int _rowsUntilPageBreak = 5000;
        private int _columnsUntilPageBreak = 20;

        public ReportDeskPublishingOptions(ReportDeskDefaultSettings defaultSettings)
        {
            // A null settings object keeps the built-in defaults.
            if (defaultSettings != null)
            {
                this._columnsUntilPageBreak = defaultSettings.DefaultColumnsUntilPageBreak;
                this._rowsUntilPageBreak = defaultSettings.DefaultRowsUntilPageBreak;
            }
        }

        public int RowsUntilPageBreak { get => _rowsUntilPageBreak; set => _rowsUntilPageBreak = value; }
        public int ColumnsUntilPageBreak { get => _columnsUntilPageBreak; set => _columnsUntilPageBreak = value; }

        public abstract string SaveToBuffer();

    }
}
