using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// Record for the BIFF Record DSFRecord.
    /// </summary>
    internal class BiffDSFRecord : BiffBaseRecord
    {
        bool _isDoubleStreamFile;

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffDSFRecord"/> class.
        /// </summary>
        /// <param name="record">The record.</param>
        public BiffDSFRecord(BiffRecord record)
            : base(record)
        {
            _isDoubleStreamFile = IntegerHelper.getInt2(Record.Data) == 1;
        }

        /// <summary>
        /// Gets a value indicating whether this file is a double stream file.
        /// </summary>
        /// <value>
        /// 		<c>true</c> if this file is a double stream file; otherwise, <c>false</c>.
        /// </value>
        public bool IsDoubleStreamFile
        {
            get { return _isDoubleStreamFile; }
        }

        /// <summary>
        /// Converts to string.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return base.ToString() + ": Is Double Stream File = " + _isDoubleStreamFile;
        }
    }
}
