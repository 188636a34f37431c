/*
 * Holds a radar chart's shadow and label flags, both false until set. The kind is fixed to Radar
 * by the base constructor.
 */
using Agora.Common.XLSharp.Read.Records.Chart;

namespace Agora.Common.XLSharp.XLCharting.ChartTypes
{
    public class XLChartTypeRadar : XLChartTypeBase
    {
        private bool _hasShadows;
        private bool _hasLabels;

        internal XLChartTypeRadar() : base(XLChartTypes.Radar)
        {
        }
        public bool HasShadows
        {
            get { return _hasShadows; }
            internal set { _hasShadows = value; }
        }
        public bool HasLabels
        {
            get { return _hasLabels; }
            internal set { _hasLabels = value; }
        }
    }
}
