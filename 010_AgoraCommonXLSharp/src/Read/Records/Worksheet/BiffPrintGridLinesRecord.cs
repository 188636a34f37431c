namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffPrintGridLinesRecord : BiffBaseRecord
    {
        // ------------- Variables

        private bool _printGridLines;

        // ------------- Constructors

        /// <summary>
        /// Reads the BIFF GRIDSET record.
        /// 
        /// The GRIDSET record says if we are printing with grid lines.
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffPrintGridLinesRecord(BiffRecord record) : base(record)
        {
            // Only a first byte of exactly 1 turns grid-line printing on; any other value,
            // including 2 or 0xFF, reads as off.
            _printGridLines = Record.Data[0] == 1;
        }

        // ------------- Properties


        public bool PrintGridLines
        {
            get { return _printGridLines; }
        }

        /// <summary>
        /// Debug text only; it appends the setting to the base record description.
        /// </summary>
        public override string ToString()
        {
            return _printGridLines ? base.ToString() + " Print Gridlines" : base.ToString() + " Do Not Print Gridlines";
        }
    }
}
