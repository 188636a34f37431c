/*
 * Reads four consecutive two-byte values at offsets 0, 2, 4 and 6 as row gutter size, column
 * gutter size, maximum row outline and maximum column outline. Each is exposed unchanged, and the
 * record needs at least 8 bytes.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffGutsRecord : BiffBaseRecord
    {
        private int _rowGutterSize;
        private int _columnGutterSize;
        private int _maxRowOutline;
        private int _maxColumnOutline;

        public BiffGutsRecord(BiffRecord record) : base(record)
        {
            _rowGutterSize = IntegerHelper.getInt2(Record.Data);
            _columnGutterSize = IntegerHelper.getInt2(Record.Data,2);
            _maxRowOutline = IntegerHelper.getInt2(Record.Data, 4);
            _maxColumnOutline = IntegerHelper.getInt2(Record.Data, 6);
        }

        public int RowGutterSize
        {
            get { return _rowGutterSize; }
        }

        public int ColumnGutterSize
        {
            get { return _columnGutterSize; }
        }

        public int MaxRowOutline
        {
            get { return _maxRowOutline; }
        }

        public int MaxColumnOutline
        {
            get { return _maxColumnOutline; }
        }
    }
}
