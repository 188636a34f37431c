/*
 * Reads the calculation mode as a two-byte value cast to XLCalculationModes.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffCalcModeRecord : BiffBaseRecord
    {
        XLCalculationModes _calcMode=XLCalculationModes.Automatic;

        public BiffCalcModeRecord(BiffRecord record) : base(record)
        {
            // This always overwrites the Automatic initializer, and a value with no matching enum
            // member is kept as its raw number.
            _calcMode = (XLCalculationModes)IntegerHelper.getInt2(Record.Data);
        }

        public XLCalculationModes CalculationMode
        {
            get { return _calcMode; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Calculation Mode = " + _calcMode;
        }
    }
}
