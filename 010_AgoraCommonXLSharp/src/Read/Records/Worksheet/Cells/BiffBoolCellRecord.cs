namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    /// <summary>
    /// 
    /// This Biff record represents a Boolean or Error cell
    /// </summary>
    internal class BiffBoolCellRecord : BiffCell
    {
        // Variables
        
        private bool _isError;
        private bool _value;

        // Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffBoolCellRecord"/> class.
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffBoolCellRecord(BiffRecord record) : base(BiffCellTypes.BooleanCell, record)
        {
            // Byte 7 is the error flag. For error cells byte 6 holds an error code, so Value is
            // left false.
            _isError = Record.Data[7] == 1;
            if(_isError == false)
            {
                _value = Record.Data[6] == 1;
            }
        }

        // Properties

        public bool IsError
        {
            get { return _isError; }
        }

        public bool Value
        {
            get { return _value; }
        }
    }
}
