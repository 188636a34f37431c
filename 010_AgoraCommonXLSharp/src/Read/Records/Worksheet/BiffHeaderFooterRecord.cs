/*
 * Reads a header or footer string from the record. HeaderFooterValue stays null when the record is
 * empty.
 */
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffHeaderFooterRecord : BiffBaseRecord
    {
        private string _hfValue;

        public BiffHeaderFooterRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            if (Record.Length == 0)
                return;

            // BIFF8 uses a two-byte character count, a flag byte at offset 2 where 1 means
            // two-byte characters, and text from offset 3. Older formats use a one-byte length at
            // offset 0 and one-byte characters from offset 1.
            if (isBiff8)
            {
                if (Record.Data[2] == 1)
                    _hfValue = StringHelper.getUnicodeString(Record.Data, 3, IntegerHelper.getInt2(Record.Data));
                else
                    _hfValue = StringHelper.getASCIIString(Record.Data, 3, IntegerHelper.getInt2(Record.Data));
            }
            else
            {
                _hfValue = StringHelper.getASCIIString(Record.Data, 1,Record.Data[0]);
            }
        }

        public string HeaderFooterValue
        {
            get{return _hfValue;}
        }

        public override string ToString()
        {
            return base.ToString()+" :"+_hfValue;
        }
    }
}
