/*
 * Reads a double from the start of the record data and exposes it as MaxIterations and in
 * ToString, with no scaling or range check.
 */
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffDeltaRecord : BiffBaseRecord
    {
        private double _maxIterations;

        public BiffDeltaRecord(BiffRecord record) : base(record)
        {
            _maxIterations = DoubleHelper.GetDouble(Record.Data);
        }

        public double MaxIterations
        {
            get { return _maxIterations; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Max Iterations = " + _maxIterations;
        }
    }
}
