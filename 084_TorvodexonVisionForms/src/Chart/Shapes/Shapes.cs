using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Torvodex.onVision.Forms.Chart.Interfaces.Definitions;

namespace Torvodex.onVision.Forms.Chart.Shapes
{
    /// <summary>Corners of a rectangle that are rounded; a side names its two corners.</summary>
    [Flags]
    public enum RectangleCorners
    {
        None = 0,
        TopLeft = 1,
        TopRight = 2,
        BottomLeft = 4,
        BottomRight = 8,
        Top = TopLeft | TopRight,
        Bottom = BottomLeft | BottomRight,
        Left = TopLeft | BottomLeft,
        Right = TopRight | BottomRight,
        All = Top | Bottom
    }

    /// <summary>A chart shape (a data point's bar, column …) with the value it stands for.</summary>
    public abstract class Shape : IShape
    {
        protected Shape(RectangleF bounds, double value, RectangleCorners preferedCorners)
        {
            Bounds = bounds;
            Value = value;
            PreferedCorners = preferedCorners;
        }

        public RectangleF Bounds { get; private set; }

        public double Value { get; private set; }

        /// <summary>The corners that are rounded: the end of a bar away from the axis.</summary>
        public RectangleCorners PreferedCorners { get; private set; }

        public abstract GraphicsPath GetRoundedPath(int radius, RectangleCorners corners);
    }

    /// <summary>A rectangular shape whose given corners are rounded with a radius.</summary>
    public class RectangleShape : Shape
    {
        public RectangleShape(RectangleF bounds, double value, RectangleCorners preferedCorners)
            : base(bounds, value, preferedCorners)
        {
        }

        public override GraphicsPath GetRoundedPath(int radius, RectangleCorners corners)
        {
            RectangleF r = Bounds;
            GraphicsPath path = new GraphicsPath();
            // The radius can't be more than half the shorter side.
            float d = Math.Min(2 * radius, Math.Min(r.Width, r.Height));
            if (d <= 0 || corners == RectangleCorners.None)
            {
                path.AddRectangle(r);
                return path;
            }

            if ((corners & RectangleCorners.TopLeft) != 0)
                path.AddArc(r.Left, r.Top, d, d, 180, 90);
            else
                path.AddLine(r.Left, r.Top, r.Left, r.Top);
            if ((corners & RectangleCorners.TopRight) != 0)
                path.AddArc(r.Right - d, r.Top, d, d, 270, 90);
            else
                path.AddLine(r.Right, r.Top, r.Right, r.Top);
            if ((corners & RectangleCorners.BottomRight) != 0)
                path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90);
            else
                path.AddLine(r.Right, r.Bottom, r.Right, r.Bottom);
            if ((corners & RectangleCorners.BottomLeft) != 0)
                path.AddArc(r.Left, r.Bottom - d, d, d, 90, 90);
            else
                path.AddLine(r.Left, r.Bottom, r.Left, r.Bottom);
            path.CloseFigure();
            return path;
        }
    }
}
