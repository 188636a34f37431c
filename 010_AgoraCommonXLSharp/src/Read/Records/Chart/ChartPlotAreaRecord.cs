/*
 * Wraps a chart plot-area record without reading any of its data, and RecordInformation returns
 * only a fixed title.
 */
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartPlotAreaRecord : BiffBaseRecord
    {
        public ChartPlotAreaRecord(
            BiffRecord record )
            : base(record)
        {
        }

        public override string RecordInformation
        {
            get
            {
                return "Chart Plot Area Record";
            }
        }
    }
}
