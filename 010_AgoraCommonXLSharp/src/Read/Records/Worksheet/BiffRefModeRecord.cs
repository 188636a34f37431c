using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// 
    /// This records specifies the reference mode that is used todispliy the position of a cell on a worksheet.
    /// 
    /// </summary>
    internal class BiffRefModeRecord : BiffBaseRecord
    {
        /// <summary>
        /// The A1 default only stands until the constructor runs, since the constructor always
        /// overwrites it from the record.
        /// </summary>
        private XLReferenceModes _refMode = XLReferenceModes.A1Mode;

        public BiffRefModeRecord(BiffRecord record) : base(record)
        {
            // Reads a 16-bit value and casts it without checking, so unknown codes pass through as
            // unnamed enum values.
            _refMode = (XLReferenceModes)IntegerHelper.getInt2(Record.Data);
        }

        public XLReferenceModes RefMode
        {
            get { return _refMode; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Ref Mode = " + _refMode;
        }
    }
}
