/*
 * Holds a chart's 3D view settings as plain properties that only this library can set. A new
 * instance has every number at 0 and every flag false until it is filled.
 */
using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// The 3D view of a chart.
    /// </summary>
    public class XLChart3D
    {
        /// <summary>
        /// The constructor is internal, so code outside the library cannot create its own
        /// instances.
        /// </summary>
        internal XLChart3D()
        {
        }

        public int Depth { get; internal set; }
        public int DistanceToEye { get; internal set; }
        public int Elevation { get; internal set; }
        public int Gap { get; internal set; }
        public int Height { get; internal set; }
        public bool IsCluster { get; internal set; }
        public bool IsPerspective { get; internal set; }
        public bool IsScaling { get; internal set; }
        public bool IsTwoDWalls { get; internal set; }
        public int Rotation { get; internal set; }
    }
}
