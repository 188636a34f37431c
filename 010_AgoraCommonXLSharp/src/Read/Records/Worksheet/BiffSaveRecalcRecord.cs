using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// 
    /// This record specifies whether formulas will be recalculated when the file is loaded in the Excel application.
    /// 
    /// </summary>
    internal class BiffSaveRecalcRecord : BiffBaseRecord
    {
        // ------------- Variables

        private bool _recalcB4Save;


        // ------------- Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffSaveRecalcRecord(BiffRecord record) : base(record)
        {
            // A whole 16-bit word is compared to 1, so any other non-zero value reads as false.
            _recalcB4Save = IntegerHelper.getInt2(Record.Data) == 1;
        }

        // ------------- Properties

        public bool RecalcB4Save
        {
            get { return _recalcB4Save; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Recalc B4 Save = " + _recalcB4Save;
        }
    }
}
