/*
 * Extracts a user name string from a write-access record, using the byte layout chosen by the
 * caller's BIFF8 flag.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    internal class BiffWriteAccessRecord : BiffBaseRecord
    {
        private string _userName = "";

        public BiffWriteAccessRecord(BiffRecord record, bool isBiff8)
            : base(record)
        {
            int stringLength=0;
            // BIFF8 layout: a two-byte character count, then a flag byte at offset 2 where 1 means
            // two-byte characters and any other value one-byte characters, then the text from
            // offset 3.
            if (isBiff8)
            {
                stringLength = IntegerHelper.getInt2(Record.Data);
                if (Record.Data[2] == 1)
                {
                    _userName = StringHelper.getUnicodeString(Record.Data, 3, stringLength);                
                }
                else
                {
                    _userName = StringHelper.getASCIIString(Record.Data, 3, stringLength);                
                }
            }
            else
            {
                // Older layout: a one-byte length at offset 0, followed by one-byte characters
                // from offset 1.
                stringLength = Record.Data[0];
                _userName = StringHelper.getASCIIString(Record.Data, 1, stringLength);                
            }
        }

        public string UserName
        {
            get { return _userName; }
        }

        public override string ToString()
        {
            return base.ToString() + ": User = " + _userName;
        }
    }
}
