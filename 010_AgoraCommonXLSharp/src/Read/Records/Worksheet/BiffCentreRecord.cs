/*
 * Reads a two-byte flag: IsCentre is true for any nonzero value and false only for 0.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffCentreRecord : BiffBaseRecord
    {
        bool _isCentre;

        public BiffCentreRecord(BiffRecord record) : base(record)
        {
            _isCentre = IntegerHelper.getInt2(Record.Data) == 0 ? false : true;
        }

        public bool IsCentre
        {
            get { return _isCentre;}
        }
    }
}
