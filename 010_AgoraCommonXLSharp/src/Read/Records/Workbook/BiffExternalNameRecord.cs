using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// A name defined in a supporting book, such as an add-in function.
    /// </summary>
    internal class BiffExternalNameRecord : BiffBaseRecord
    {
        private string _name;

        public BiffExternalNameRecord(BiffRecord record) : base(record)
        {
            int length = Record.Data[6];
            _name = (Record.Data[7] & 0x01) != 0
                ? StringHelper.getUnicodeString(Record.Data, 8, length)
                : StringHelper.getASCIIString(Record.Data, 8, length);
        }

        public string Name { get { return _name; } }
    }
}
