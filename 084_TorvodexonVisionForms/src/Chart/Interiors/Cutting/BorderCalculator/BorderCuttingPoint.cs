using System;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.CuttingPoints;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting.BorderCalculator
{
    /// <summary>
    /// Reprezentuje punkt przecięcia linii podziału i ramki na nim wyznaczony
    /// </summary>
    internal class BorderCuttingPoint : BorderPoint
    {
        /// <summary>
        /// Marks a border point as a place where the cut line meets the frame. CalculateCircle
        /// tells these apart from the other border points by their type.
        /// </summary>
        internal BorderCuttingPoint(CuttingPoint point) : base(point)
        {
        }

        public override string ToString()
        {
            return String.Format("CP: ({0})", Point.ToString());
        }
    }
}
