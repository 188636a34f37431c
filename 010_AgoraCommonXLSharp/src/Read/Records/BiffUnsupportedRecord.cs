namespace Agora.Common.XLSharp.Read.Records
{
    /// <summary>
    /// A record the reader keeps but does not interpret.
    /// </summary>
    internal class BiffUnsupportedRecord : BiffBaseRecord
    {
        public BiffUnsupportedRecord(BiffRecord record) : base(record)
        {
        }
    }
}
