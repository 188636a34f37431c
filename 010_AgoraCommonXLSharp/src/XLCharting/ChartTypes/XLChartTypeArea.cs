/*
 * An abstract base holds what every chart type shares: its kind, a 3D flag, a z-order and a series
 * data format. The area chart adds stacked, percentage and shadow flags on top of it. Each derived
 * type passes its fixed XLChartTypes value to the base constructor, so Type is set once and has no
 * setter. Everything else is filled through internal setters within the assembly.
 */
using System;
using Agora.Common.XLSharp.Read.Records.Chart;

namespace Agora.Common.XLSharp.XLCharting.ChartTypes
{
    public abstract class XLChartTypeBase
    {
        private XLChartTypes _type;
        private bool _is3D;
        private int _zOrder;
        private XLChartSeriesDataFormat _dataFormat;

        /// <summary>
        /// Internal, so only types in this assembly can derive from the base and fix a chart kind.
        /// </summary>
        internal XLChartTypeBase(XLChartTypes type)
        {
            _type = type;
        }
        /// <summary>
        /// Null until a setter assigns it.
        /// </summary>
        public XLChartSeriesDataFormat DataFormat
        {
            get { return _dataFormat; }
            internal set { _dataFormat = value; }
        }
        public int ZOrder
        {
            get { return _zOrder; }
            internal set { _zOrder = value; }
        }
        public bool Is3D
        {
            get { return _is3D; }
            internal set { _is3D = value; }
        }
        public XLChartTypes Type
        {
            get { return _type; }
        }
    }
    public class XLChartTypeArea : XLChartTypeBase
    {
        private bool _isStacked;
        private bool _isInPercentage;
        private bool _hasShadow;

        /// <summary>
        /// Fixes Type to Area.
        /// </summary>
        internal XLChartTypeArea() : base(XLChartTypes.Area)
        {
        }
        public bool IsStacked
        {
            get { return _isStacked; }
            internal set { _isStacked = value; }
        }
        public bool IsInPercentage
        {
            get { return _isInPercentage; }
            internal set { _isInPercentage = value; }
        }
        public bool HasShadow
        {
            get { return _hasShadow; }
            internal set { _hasShadow = value; }
        }

    }
}
