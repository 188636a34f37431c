/*
 * Reads the default column width as a two-byte value from the start of the record and exposes it
 * unchanged.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffDefaultColumnWidthRecord : BiffBaseRecord
    {
        private int _width;

        public BiffDefaultColumnWidthRecord(BiffRecord record) : base(record)
        {
            _width = IntegerHelper.getInt2(Record.Data);
        }

        public int ColumnWidth
        {
            get { return _width; }
        }
    }
}
