/*
 * Builds the brush path of a radial gradient: a circle that reaches, from the gradient center, the
 * farthest corner of the shape's bounds.
 */
using System;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;
using System.Runtime.Serialization;

namespace Torvodex.onVision.Forms.Chart.Interiors.InteriorDefinition.Gradient
{
	[Serializable]
	[DataContract]
	public class RadialGradientInterior:GeometryGradientInterior
	{
        public RadialGradientInterior(Torvodex.onVision.Forms.Colors.IColorTable colorTable)
            : base(colorTable)
		{
		}

		internal RadialGradientInterior(Torvodex.onVision.Forms.Colors.IColorTable colorTable,IGradientInterior other)
			:base(colorTable,other)
		{
		}

		protected override System.Drawing.Drawing2D.GraphicsPath GetBrushPath(System.Drawing.Drawing2D.GraphicsPath shapePath)
        {
            // The bounds are rounded to whole units, and the circle is laid out around the origin.
            // The base class's matrix built from these bounds is then applied to it.
            System.Drawing.RectangleF pathBoundary = System.Drawing.Rectangle.Round(shapePath.GetBounds());
            System.Drawing.RectangleF gradientBoundaries = GetGradientBoundary(pathBoundary);
            System.Drawing.Drawing2D.Matrix matrix = GetTransformMatrix(pathBoundary, new System.Drawing.Drawing2D.Matrix());
            System.Drawing.Drawing2D.GraphicsPath brushPath = new System.Drawing.Drawing2D.GraphicsPath();
            brushPath.AddEllipse(gradientBoundaries);
            brushPath.Transform(matrix);
            return brushPath;
        }

        protected override System.Drawing.RectangleF GetGradientBoundary(System.Drawing.RectangleF pathBoundary)
        {
            // CenterPosition is used as a fraction of the bounds. On each axis, the larger of it
            // and its complement gives the reach to the farther edge. For bounds 100 by 50 with
            // center (0.2, 0.5), the reach is 80 and 25 and the radius is about 83.8, so the
            // circle spans -83.8 to 83.8.
            float centerX = 1 - CenterPosition.X;
            float centerY = 1 - CenterPosition.Y;
            float maxCenterX = Math.Max(CenterPosition.X, centerX);
            float maxCenterY = Math.Max(CenterPosition.Y, centerY);
            float widthToCenter = pathBoundary.Width * maxCenterX;
            float heightToCenter = pathBoundary.Height * maxCenterY;

            float radius = (float)Math.Sqrt(widthToCenter * widthToCenter + heightToCenter * heightToCenter);
            float size = (2.0f * radius);

            return new System.Drawing.RectangleF(-radius, -radius, size, size);
        }
    }
}
