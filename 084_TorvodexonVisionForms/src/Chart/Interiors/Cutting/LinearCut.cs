/*
 * Cuts a shape along a straight line through two cutting points and gives back the kept part as a
 * polygon. The two points go into a border point set, which yields the polygon's corners as
 * cutting points. These are mapped onto the shape's bounding box to draw the result. A memento
 * keeps the two points so that they can be restored.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.BorderCalculator;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.Mementos;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting
{
    /// <summary>
    /// Cuts a shape along the straight line between the two cutting points; the part that runs
    /// from the left top corner is kept, the other part where Invert is set.
    /// </summary>
    [DataContract]
    [Serializable]
    public class LinearCut : Cutting
    {
        public LinearCut()
        {
            // The default line runs horizontally across the middle, from (0, 0.5) to (1, 0.5) as
            // shares of the width and height.
            FirstCuttingPoint = new CuttingPoints.CuttingPointRelative(new PointF(0, 0.5f));
            SecondCuttingPoint = new CuttingPoints.CuttingPointRelative(new PointF(1f, 0.5f));
        }

        internal LinearCut(Cutting other)
            : base(other)
        {
            // Keeps the other cutting's Invert flag. Where the inherited first point is empty,
            // both points fall back to the middle line.
            Invert = other.Invert;
            if (FirstCuttingPoint.IsEmpty)
            {
                FirstCuttingPoint = new CuttingPoints.CuttingPointRelative(new PointF(0, 0.5f));
                SecondCuttingPoint = new CuttingPoints.CuttingPointRelative(new PointF(1f, 0.5f));
            }
        }

        public override ICutting Clone()
        {
            return AsLinear();
        }

        /// <summary>The polygon of the kept part, placed over the bounds of the shape.</summary>
        public override GraphicsPath GetCuttingPath(GraphicsPath shapePath)
        {
            // When the cutting points do not make a valid shape, the whole shape path is returned
            // uncut.
            if (!IsCuttingShapeValid())
                return shapePath;
            RectangleF bounds = shapePath.GetBounds();
            BorderPoints borderPoints = new BorderPoints();
            borderPoints.AddCuttingPoint(FirstCuttingPoint);
            borderPoints.AddCuttingPoint(SecondCuttingPoint);
            IList<BorderPoint> points = GetCuttingPoints(borderPoints);

            GraphicsPath result = new GraphicsPath();
            // Fewer than three points cannot enclose an area, so an empty path is returned and
            // nothing is kept.
            if (points.Count < 3)
                return result;
            PointF[] polygon = new PointF[points.Count];
            for (int i = 0; i < points.Count; i++)
                polygon[i] = points[i].Point.GetScreenPoint(bounds.Width, bounds.Height, bounds.Left, bounds.Top);
            result.AddPolygon(polygon);
            return result;
        }

        public override Memento CreateMemento()
        {
            // The memento holds only the two points; Invert is not part of it.
            return new LinearCutMemento(FirstCuttingPoint, SecondCuttingPoint);
        }

        public override void SetMemento(Memento memento)
        {
            // A memento of any other type is ignored and the points stay as they are.
            LinearCutMemento linearCutMemento = memento as LinearCutMemento;
            if (linearCutMemento != null)
            {
                FirstCuttingPoint = linearCutMemento.FirstCuttingPoint;
                SecondCuttingPoint = linearCutMemento.SecondCuttingPoint;
            }
        }

        public override void DebugValidate()
        {
        }
    }
}
