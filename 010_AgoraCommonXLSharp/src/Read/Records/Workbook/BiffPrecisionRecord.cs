/*
 * Reads a two-byte workbook precision flag and exposes it as a boolean: PrecisionAsDisplayed is
 * true when the stored value is 0 and false for any other value.
 */
namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    internal class BiffPrecisionRecord : BiffBaseRecord
    {
        private bool _precisionAsDisplayed;

        public BiffPrecisionRecord(BiffRecord record)
            : base(record)
        {
            _precisionAsDisplayed = Helpers.IntegerHelper.getInt2(Record.Data) == 0;
        }

        public bool PrecisionAsDisplayed
        {
            get { return _precisionAsDisplayed; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Precision As Display = " + _precisionAsDisplayed;
        }
    }
}
