/*
 * Reads a zoom ratio stored as two 16-bit values, a numerator at offset 0 and a denominator at
 * offset 2, and exposes both unchanged; only ToString combines them into a percentage.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffSCLRecord : BiffBaseRecord
    {
        // Variables

        private int _numerator;
        private int _denominator;


        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffSCLRecord(BiffRecord record) : base(record)
        {
            _numerator = IntegerHelper.getInt2(Record.Data);
            _denominator = IntegerHelper.getInt2(Record.Data,2);
        }

        // Properties

        public int Numerator
        {
            get { return _numerator; }

        }

        public int Denominator
        {
            get { return _denominator; }
        }

        public override string ToString()
        {
            // Integer arithmetic truncates: numerator 3 and denominator 4 give 300 / 4 = 75%,
            // while 2 and 3 give 200 / 3 = 66%.
            return base.ToString() + " Zoom Factor :" + (_numerator * 100 / _denominator) + "%";
        }
    }
}
