namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    ///
    /// This record specifies whether row and column headings will  be printed.
    ///
    /// Note that this record is only available in BIFF7+
    /// </summary>
    internal class BiffPrintHeadersRecord : BiffBaseRecord
    {
        // ------------- Variables

        private bool _printHeaders;

        // ------------- Constructors

        /// <summary>
        /// Reads the BIFF HEADER record.
        ///
        /// The HEADER record says if we are printing with rol an column headers.
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffPrintHeadersRecord(BiffRecord record) : base(record)
        {
            // Only a first byte of exactly 1 turns heading printing on; every other byte value
            // reads as off.
            _printHeaders = Record.Data[0] == 1;
        }

        // ------------- Properties

        public bool PrintHeaders
        {
            get { return _printHeaders; }
        }

        /// <summary>
        /// Debug text only, built from the base description plus the parsed flag.
        /// </summary>
        public override string ToString()
        {
            return _printHeaders ? base.ToString() + " Print Headers" : base.ToString() + " Do Not Print Headers";
        }
    }
}
