namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The pivot table a chart is based on.
    /// </summary>
    internal class ChartSBaseRef : BiffBaseRecord
    {
        public ChartSBaseRef(BiffRecord record) : base(record)
        {
        }
    }
}
