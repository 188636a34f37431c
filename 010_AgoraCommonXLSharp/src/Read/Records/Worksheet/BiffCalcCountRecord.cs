/*
 * Reads a two-byte value from the start of the record and exposes it unchanged as
 * CalculationIteration and in ToString.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffCalcCountRecord : BiffBaseRecord
    {
        private int _calcCount;

        public BiffCalcCountRecord(BiffRecord record) : base(record)
        {
            _calcCount = IntegerHelper.getInt2(Record.Data);
        }

        public int CalculationIteration
        {
            get { return _calcCount; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Calc Iterations = " + _calcCount;
        }

    }
}
