using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// Record for the BIFF Record Format.
    /// </summary>
    internal class BiffFormatRecord : BiffBaseRecord
    {
        int _formatIndex = 0;
        string _formatString = "";

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffFormatRecord"/> class.
        /// </summary>
        /// <param name="record">The record.</param>
        /// <param name="isBiff8">if set to <c>true</c> [is BIFF8].</param>
        public BiffFormatRecord(BiffRecord record, bool isBiff8)
            : base(record)
        {
            _formatIndex = IntegerHelper.getInt2(Record.Data);

            int len;
            if (isBiff8)
            {
                len = IntegerHelper.getInt2(Record.Data, 2);
                if (Record.Data[4] == 0)
                {
                    _formatString = StringHelper.getASCIIString(Record.Data, 5, len);
                }
                else
                {
                    _formatString = StringHelper.getUnicodeString(Record.Data, 5, len);
                }
            }
            else
            {
                len = Record.Data[2];
                _formatString = StringHelper.getASCIIString(Record.Data, 3, len);
            }
        }

        /// <summary>
        /// Gets the format string.
        /// </summary>
        /// <value>The format string.</value>
        public string FormatString
        {
            get { return _formatString; }
        }

        /// <summary>
        /// Gets the index of the format.
        /// </summary>
        /// <value>The index of the format.</value>
        public int FormatIndex
        {
            get { return _formatIndex; }
        }
    }
}
