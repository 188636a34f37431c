using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    internal class BiffStringRecord : BiffBaseRecord
    {
        // Variables

        private int _length;
        private string _value;

        // Coonstructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffStringRecord"/> class.
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffStringRecord(BiffRecord record) : base(record)
        {
            // The helper fills the character count through the ref argument, and StringLength
            // exposes it.
            _value = StringHelper.getString(Record.Data, ref _length);
        }

        // Properties

        public string Value
        {
            get { return _value; }
        }

        public int StringLength
        {
            get { return _length; }
        }
    }
}
