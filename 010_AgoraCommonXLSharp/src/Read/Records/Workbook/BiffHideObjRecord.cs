using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// Record for the BIFF Record HideObj.
    /// </summary>
    internal class BiffHideObjRecord : BiffBaseRecord
    {
        private XLHideObjectModes _hideMode = XLHideObjectModes.ShowAll;

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffHideObjRecord"/> class.
        /// </summary>
        /// <param name="record">The record.</param>
        public BiffHideObjRecord(BiffRecord record) : base(record)
        {
            _hideMode = (XLHideObjectModes)IntegerHelper.getInt2(Record.Data);
        }

        #region Public Properties
        /// <summary>
        /// Gets the object hide mode.
        /// </summary>
        /// <value>The object hide mode.</value>
        public XLHideObjectModes ObjectHideMode => _hideMode;
        #endregion

        /// <summary>
        /// Converts to string.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return base.ToString() + " HideMode = " + _hideMode;
        }
    }
}
