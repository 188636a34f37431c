using System;
using System.Drawing;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.CuttingPoints;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting.BorderCalculator
{
    /// <summary>
    /// A point of the border of a shape, on a square of DefaultScreenWidth x DefaultScreenHeight.
    /// Points sort counter-clockwise around the border, starting at the left top corner and
    /// running down the left side.
    /// </summary>
    public class BorderPoint : IComparable<BorderPoint>
    {
        internal const float DefaultScreenWidth = 100f;
        internal const float DefaultScreenHeight = 100f;

        private readonly CuttingPoint _point;

        internal BorderPoint(CuttingPoint point)
        {
            _point = point;
        }

        public CuttingPoint Point
        {
            get { return _point; }
        }

        private PointF ScreenPoint
        {
            get { return _point.GetScreenPoint(DefaultScreenWidth, DefaultScreenHeight, 0, 0); }
        }

        /// <summary>The distance along the border from the left top corner, counter-clockwise.</summary>
        private float BorderPosition
        {
            get
            {
                PointF p = ScreenPoint;
                const float w = DefaultScreenWidth, h = DefaultScreenHeight;
                if (p.X == 0)
                    return p.Y;
                if (p.Y == h)
                    return h + p.X;
                if (p.X == w)
                    return h + w + (h - p.Y);
                if (p.Y == 0)
                    return 2 * h + w + (w - p.X);
                // A point inside the square is placed by its angle around the centre.
                double angle = Math.Atan2(p.Y - h / 2, w / 2 - p.X);
                return (float)((angle + Math.PI) / (2 * Math.PI) * 2 * (w + h));
            }
        }

        public int CompareTo(BorderPoint other)
        {
            return BorderPosition.CompareTo(other.BorderPosition);
        }

        /// <summary>Two border points are equal where they lie at the same place.</summary>
        public override bool Equals(object obj)
        {
            BorderPoint other = obj as BorderPoint;
            return other != null && ScreenPoint == other.ScreenPoint;
        }

        public override int GetHashCode()
        {
            return ScreenPoint.GetHashCode();
        }

        public override string ToString()
        {
            return String.Format("BP: ({0})", _point);
        }
    }
}
