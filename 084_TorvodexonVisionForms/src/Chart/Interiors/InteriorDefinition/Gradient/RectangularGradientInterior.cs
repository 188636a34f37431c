/*
 * Makes the gradient path a rectangle centered on the origin, enlarged when the center moves away
 * from the middle, then translated to the center and scaled. This class adds no rotation, so Angle
 * does not affect this gradient.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;

using Torvodex.onVision.Forms.Colors;
namespace Torvodex.onVision.Forms.Chart.Interiors.InteriorDefinition.Gradient
{
    [Serializable, DataContract()]
    public class RectangularGradientInterior : GeometryGradientInterior
    {
        public RectangularGradientInterior(IColorTable colorTable)
            : base(colorTable) { }
        
        internal RectangularGradientInterior(IColorTable colorTable, IGradientInterior other)
            : base(colorTable, other) { }

        protected override GraphicsPath GetBrushPath(GraphicsPath shapePath)
        {
            // Bounds are rounded to whole pixels before the boundary and offset are derived from
            // them.
            RectangleF pathBoundary = Rectangle.Round(shapePath.GetBounds());
            RectangleF gradientBoundary = GetGradientBoundary(pathBoundary);

            Matrix transform = GetTransformMatrix(pathBoundary, new Matrix());
            GraphicsPath brushPath = new GraphicsPath();

            brushPath.AddRectangle(gradientBoundary);
            brushPath.Transform(transform);

            return brushPath;
        }

        protected override RectangleF GetGradientBoundary(RectangleF pathBoundary)
        {
            float halfWidth = pathBoundary.Width / 2.0f;
            float halfHeight = pathBoundary.Height / 2.0f;
            float xdist;
            float ydist;
            
            PointF position = CenterPosition;

            xdist = Math.Abs(position.X - 0.5f);
            ydist = Math.Abs(CenterPosition.Y - 0.5f);

            // For width 100 and CenterPosition.X 0.8, xdist is 0.3 and halfWidth 50 + 30 = 80, so
            // the rectangle spans -80 to 80; translated by Left + 80, it runs from Left to Left +
            // 160 and still covers the whole shape.
            halfWidth += pathBoundary.Width * xdist;
            halfHeight += pathBoundary.Height * ydist;

            return new RectangleF(-halfWidth, -halfHeight, 2 * halfWidth, 2 * halfHeight);
        }

        /// <summary>
        /// Unlike the base version, only translation and scale are applied here, with no rotation.
        /// </summary>
        protected override Matrix GetTransformMatrix(RectangleF pathBoundary, Matrix matrix)
        {
            PointF offset = GetOffset(pathBoundary);
            Matrix transform = matrix.Clone();
		    transform.Translate(offset.X, offset.Y);
    		
            //gradient fill only
            transform.Scale(Scale.X, Scale.Y);
            
            return transform;
        }
    }
}
