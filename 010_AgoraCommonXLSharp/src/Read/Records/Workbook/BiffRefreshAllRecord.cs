/*
 * Reads a two-byte refresh-all flag from the start of the record. RefreshAll is true only when the
 * value is exactly 1, so 0 and every other nonzero value give false.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    internal class BiffRefreshAllRecord : BiffBaseRecord
    {
        private bool _refreshAll;

        public BiffRefreshAllRecord(BiffRecord record)
            : base(record)
        {
            _refreshAll = IntegerHelper.getInt2(Record.Data) == 1;
        }

        public bool RefreshAll
        {
            get { return _refreshAll; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Refresh All = " + _refreshAll;
        }
    }
}
