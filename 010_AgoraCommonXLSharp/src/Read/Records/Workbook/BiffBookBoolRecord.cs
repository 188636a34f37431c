using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// Record for the BIFF Record BookBool (Save External Link Values)
    /// </summary>
    internal class BiffBookBoolRecord : BiffBaseRecord
    {
        private bool _saveExternalLinkValues;

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffBookBoolRecord"/> class.
        /// </summary>
        /// <param name="record">The record.</param>
        public BiffBookBoolRecord(BiffRecord record)
            : base(record)
        {
            _saveExternalLinkValues = IntegerHelper.getInt2(Record.Data) == 0;
        }

        /// <summary>
        /// Gets a value indicating whether [save external link values].
        /// </summary>
        /// <value>
        /// 	<c>true</c> if [save external link values]; otherwise, <c>false</c>.
        /// </value>
        public bool SaveExternalLinkValues
        {
            get { return _saveExternalLinkValues; }
        }

        /// <summary>
        /// Converts to string.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return base.ToString() + ": Save External Link Values = " + _saveExternalLinkValues;
        }
    }
}
