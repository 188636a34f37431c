/*
 * Builds a PathGradientBrush for a shape from a brush path that each subclass supplies through
 * GetBrushPath. CenterPosition gives the gradient center as fractions of the shape's bounding box,
 * so (0.5, 0.5) is its middle, and Scale stretches the brush path in GetTransformMatrix. GetBrush
 * combines the subclass path with the base class's ColorBlend and the center point computed here.
 */
using System;
using System.Drawing.Drawing2D;
using System.Drawing;
using System.Runtime.Serialization;

using Torvodex.onVision.Forms.Colors;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;

namespace Torvodex.onVision.Forms.Chart.Interiors.InteriorDefinition.Gradient
{
	[Serializable, DataContract()]
	public abstract class GeometryGradientInterior : GradientInterior, IGeometryGradientInterior
	{
        [DataMember(Name = "CenterPosition")]
        private PointF _centerPosition = new PointF(0.5f, 0.5f);

        public PointF CenterPosition
        {
            get { return _centerPosition; }
            set { _centerPosition = value; }
        }

        [DataMember(Name = "Scale")]
        private PointF _scale = new PointF(1, 1);

        public PointF Scale
        {
            get { return _scale; }
            set { _scale = value; }
        }

        protected GeometryGradientInterior(IColorTable colorTable)
            : base(colorTable) { }

        internal GeometryGradientInterior(IColorTable colorTable, IGradientInterior other)
            : base(colorTable, other) 
        {
            // Center and scale are copied only when the source is also a geometry gradient; any
            // other gradient keeps the defaults (0.5, 0.5) and (1, 1).
            GeometryGradientInterior geoInterior = other as GeometryGradientInterior;
            
            if (geoInterior != null)
            {
                _centerPosition = geoInterior._centerPosition;
                _scale = geoInterior._scale;
            }
        }

        public override Brush GetBrush(GraphicsPath shapePath)
        {
            GraphicsPath brushPath = GetBrushPath(shapePath);

            // An empty brush path falls back to a clone of the transparent system brush, so the
            // caller gets its own instance rather than the shared static one.
            if (brushPath.GetBounds().IsEmpty)
                return (System.Drawing.Brush)Brushes.Transparent.Clone();
            
            return new PathGradientBrush(brushPath)
                {
                    InterpolationColors = ColorBlend(),
                    CenterPoint = GetCenterPoint(shapePath)
                };
        }

		protected virtual PointF GetCenterPoint( GraphicsPath shapePath )
		{
			RectangleF shapePathBounds = shapePath.GetBounds();

			// Bounds at Left 10, Top 20, 100 wide and 50 high with center (0.5, 0.5) give x 50, y
			// 25 and the point (60, 45).
			float x = shapePathBounds.Width * CenterPosition.X;
			float y = shapePathBounds.Height * CenterPosition.Y;

			return new PointF(shapePathBounds.Left + x, shapePathBounds.Top + y);
		}

        protected abstract GraphicsPath GetBrushPath(GraphicsPath shapePath);


        protected virtual Matrix GetTransformMatrix(RectangleF pathBoundary, Matrix matrix)
        {
            PointF offset = GetOffset(pathBoundary);
            // The input matrix is cloned so the caller's matrix stays unchanged. In the default
            // prepend order, points are rotated by Angle first, then scaled, then moved to the
            // offset.
            Matrix transform = matrix.Clone();

		    transform.Translate(offset.X, offset.Y);
            transform.Scale(_scale.X, _scale.Y);
            transform.Rotate(Angle);

            return transform;
        }

        /// <summary>
        /// Same center formula as GetCenterPoint, but applied to the given boundary, which the
        /// rectangular subclass rounds first.
        /// </summary>
        protected virtual PointF GetOffset(RectangleF pathBoundary)
        {
            return new PointF(
                    pathBoundary.Left + pathBoundary.Width * CenterPosition.X,
                    pathBoundary.Top + pathBoundary.Height * CenterPosition.Y);
        }

        /// <summary>
        /// The base version returns the boundary unchanged; subclasses may enlarge it.
        /// </summary>
        protected virtual RectangleF GetGradientBoundary(RectangleF pathBoundary)
        {
            return pathBoundary;
        }
    }
}
