/*
 * Reads a two-byte flag: IsIterationsEnabled is true only when the value is exactly 1, so 0 and
 * every other value give false.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffIterationRecord: BiffBaseRecord
    {
        private bool _isIterationsEnabled;

        public BiffIterationRecord(BiffRecord record): base(record)
        {
            _isIterationsEnabled = IntegerHelper.getInt2(Record.Data) == 1;
        }

        public bool IsIterationsEnabled
        {
            get { return _isIterationsEnabled; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Iterations Enabled = " + _isIterationsEnabled;
        }
    }
}
