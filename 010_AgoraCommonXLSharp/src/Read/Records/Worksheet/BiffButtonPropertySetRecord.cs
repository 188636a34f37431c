/*
 * Reads a code name string from the record. The layout is a two-byte character count, then a flag
 * byte at offset 2 that selects two-byte characters when it equals 1 and one-byte characters
 * otherwise, then the text from offset 3.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffButtonPropertySetRecord : BiffBaseRecord
    {
        private string _codeName="";

        public BiffButtonPropertySetRecord(BiffRecord record)
            : base(record)
        {
            int stringLength = IntegerHelper.getInt2(record.Data);
            if (record.Data[2] == 1)
            {
                _codeName = StringHelper.getUnicodeString(record.Data, 3, stringLength);                
            }
            else
            {
                _codeName = StringHelper.getASCIIString(record.Data, 3, stringLength);                
            }
        }

        public string CodeName
        {
            get { return _codeName; }
        }

        public override string ToString()
        {
            return base.ToString() + ": Code Name = " + _codeName;
        }
    }
}
