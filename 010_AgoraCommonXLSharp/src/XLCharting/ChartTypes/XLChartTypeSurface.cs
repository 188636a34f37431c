/*
 * Holds a surface chart's fill and shading flags, both false until set.
 */
namespace Agora.Common.XLSharp.XLCharting.ChartTypes
{
    public class XLChartTypeSurface : XLChartTypeBase
    {
        private bool _isFillSurface;
        private bool _is3DPhongShade;

        internal XLChartTypeSurface() : base(XLChartTypes.Surface)
        {
        }

        /// <summary>
        /// These setters are public, unlike the other chart types, so code outside the assembly can
        /// change both flags.
        /// </summary>
        public bool IsFillSurface
        {
            get { return _isFillSurface; }
            set { _isFillSurface = value; }
        }
        public bool Is3DPhongShade
        {
            get { return _is3DPhongShade; }
            set { _is3DPhongShade = value; }
        }
    }
}
