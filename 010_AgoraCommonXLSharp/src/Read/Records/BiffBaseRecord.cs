namespace Agora.Common.XLSharp.Read.Records
{
    /// <summary>
    /// Base of every interpreted record: it keeps the raw record it was built from and the nesting
    /// depth a chart substream gives it.
    /// </summary>
    public abstract class BiffBaseRecord
    {
        private BiffRecord _record;
        private int _chartDepth;

        protected BiffBaseRecord(BiffRecord record)
        {
            _record = record;
        }

        public BiffRecord Record
        {
            get { return _record; }
        }

        public int Code
        {
            get { return _record.Code; }
        }

        /// <summary>
        /// Depth inside the Begin/End blocks of a chart substream; 0 outside charts.
        /// </summary>
        public int ChartDepth
        {
            get { return _chartDepth; }
            set { _chartDepth = value; }
        }

        /// <summary>
        /// A description of the record for debug purposes.
        /// </summary>
        public virtual string RecordInformation
        {
            get { return ToString() + " (0x" + _record.Code.ToString("X4") + "), Length = " + _record.Length; }
        }

        public override string ToString()
        {
            return BiffRecordFactory.ToString(_record.Code);
        }
    }
}
