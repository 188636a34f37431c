/*
 * Draws a chart shape with GDI+ in a fixed order: optional shadow, then each enabled fill
 * interior, then the border. All of it happens inside a saved graphics state that is restored even
 * when drawing throws. Border radius and shadow offset are given in points and are turned into
 * pixels from the device DPI. A fill with a cut is clipped to the scan rectangles where the shape
 * meets the cut, worked out in an orientation chosen by the shape's preferred corners. When a
 * shape's value lies below the axis, the graphics and the path are mirrored about the axis before
 * fill and border.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Torvodex.onVision.Forms.Chart.Interfaces.Definitions;
using Torvodex.onVision.Forms.Chart.Interfaces.Formats;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;
using Torvodex.onVision.Forms.Chart.Interfaces.Renderers;
using Torvodex.onVision.Forms.Chart.Interiors;
using Torvodex.onVision.Forms.Chart.Shapes;
using Point=System.Drawing.Point;
using Cutting = Torvodex.onVision.Forms.Chart.Interiors.Cutting;

namespace Torvodex.onVision.Forms.Chart.Renderers
{
    public class ShapeRenderer
    {
        private const float PointDpi = 72.0f;
        private static readonly float SqrtTwo = (float) Math.Sqrt(2.0);

        public static void Render(Graphics graphics, Shape shape, ShapeFormat shapeFormat)
        {
            Render(graphics, shape, shapeFormat, new DrawShapeContext());
        }

        public static void Render(Graphics graphics, Shape shape, ShapeFormat shapeFormat, DrawShapeContext context)
        {
            // The preferred corners are copied into the context so that cutting later knows how to
            // orient the shape.
            context.PreferedCorners = shape.PreferedCorners;
            GraphicsState state = graphics.Save();
            try
            {
                // The shadow is drawn first, before any mirroring, so the shape covers it.
                RenderShadow(graphics, shape, shapeFormat, shapeFormat.Shadow);
                GraphicsPath shapePath = GetPath(graphics, shape, shapeFormat);
                // The path and the graphics get the same mirror, with x becoming offset minus x (y
                // for vertical charts). For the outline the two cancel out, but brushes and cuts
                // built from the mirrored path come out mirrored.
                if (shapeFormat.InvertIfNegative && shape.Value < context.AxisCrossesAt)
                {
                    TransformGraphicsAndShape(graphics, context, shapePath);
                }
                RenderFill(graphics, shape, shapePath, shapeFormat, context);
                RenderBorder(graphics, shape, shapePath, shapeFormat, shapeFormat.Border, context);
            }
            finally
            {
                graphics.Restore(state);
            }
        }

        private static GraphicsPath GetPath(Graphics graphics, Shape shape, ShapeFormat shapeFormat)
        {
            // The radius in points becomes whole pixels and is then truncated to int; at 96 DPI a
            // 6 point radius gives 8 pixels.
            int radius = (int)TransformPointWidthToPixelWidth(graphics, shapeFormat.Border.Radius);
            return shape.GetRoundedPath(radius, shape.PreferedCorners);
        }

        private static GraphicsPath GetShadowPath(Shape shape, ShapeFormat shapeFormat)
        {
            // The shadow path takes the border radius as it stands plus 5 and rounds every corner,
            // whatever the shape's preferred corners.
            return shape.GetRoundedPath(shapeFormat.Border.Radius + 5, RectangleCorners.All);
        }

        private static void RenderFill(
            Graphics graphics,
            Shape shape,
            GraphicsPath shapePath,
            ShapeFormat shapeFormat,
            DrawShapeContext context)
        {
            // Interiors are drawn in list order, each over the ones before it, and disabled or
            // empty ones are skipped.
            foreach (IInteriorDefinition interiorDefinition in shapeFormat.Fill.Interiors)
            {
                if (!interiorDefinition.Enabled || interiorDefinition is EmptyInterior)
                    continue;

                // The state is saved per interior, so a smoothing change for one does not carry
                // over to the next.
                GraphicsState state = graphics.Save();
                try
                {
                    GraphicsPath cuttedPath = CreateCuttedPath(
                        shapePath,
                        interiorDefinition.Cutting,
                        context.PreferedCorners);

                    // An uncut rectangle with square corners is drawn without antialiasing so its
                    // straight edges stay sharp.
                    if (shape is RectangleShape &&
                        interiorDefinition.Cutting is Cutting.UnCut &&
                        shapeFormat.Border.Radius == 0)
                    {
                        graphics.SmoothingMode = SmoothingMode.None;
                    }

                    // The brush is built from the whole shape, not the cut path, so a gradient
                    // spans the full shape and the cut only clips it.
                    using (Brush brush = interiorDefinition.GetBrush(shapePath))
                    {
                        graphics.FillPath(brush, cuttedPath);
                        // Only uncut fills get an outline, drawn with the interior's pen.
                        if (interiorDefinition.Cutting is Cutting.UnCut)
                        {
                            Pen pen = interiorDefinition.GetPen(graphics, shapePath);
                            graphics.DrawPath(pen, cuttedPath);
                        }
                    }
                }
                finally
                {
                    graphics.Restore(state);
                }
            }
        }

        private static void TransformGraphicsAndShape(Graphics graphics, DrawShapeContext context, GraphicsPath shapePath)
        {
            if (context.VerticalDirection)
            {
                TransformGraphicsAndShapeVertically(graphics, context, shapePath);
            }
            else
            {
                TransformGraphicsAndShapeHorizontally(graphics, context, shapePath);
            }
        }

        private static void TransformGraphicsAndShapeHorizontally(Graphics graphics, DrawShapeContext context, GraphicsPath shapePath)
        {
            Matrix shapeMatrix = new Matrix();
            shapeMatrix.Translate((float)context.AxisCrossesAtPixelOffset, 0);
            shapeMatrix.Scale(-1, 1);
            shapePath.Transform(shapeMatrix);

            graphics.TranslateTransform((float)context.AxisCrossesAtPixelOffset, 0);
            graphics.ScaleTransform(-1, 1);
        }

        private static void TransformGraphicsAndShapeVertically(Graphics graphics, DrawShapeContext context, GraphicsPath shapePath)
        {
            Matrix shapeMatrix = new Matrix();
            shapeMatrix.Translate(0, (float)context.AxisCrossesAtPixelOffset);
            shapeMatrix.Scale(1, -1);
            shapePath.Transform(shapeMatrix);

            graphics.TranslateTransform(0, (float)context.AxisCrossesAtPixelOffset);
            graphics.ScaleTransform(1, -1);
        }

        private static GraphicsPath CreateCuttedPath(GraphicsPath shapePath, ICutting cutting, RectangleCorners preferedCorners)
        {
            // An uncut fill reuses the shape path object itself.
            if (cutting is Cutting.UnCut)
                return shapePath;

            // For left or right preferred corners the shape is turned to the top and bottom
            // orientation, the cut is applied there, and the result is turned back.
            GraphicsPath normalizedShape = GetNormalizedShape(shapePath, preferedCorners);

            GraphicsPath cuttingPath = cutting.GetCuttingPath(normalizedShape);
            Region cuttedShape = new Region(normalizedShape);
            cuttedShape.Intersect(cuttingPath);

            // The intersection becomes a path of its scan rectangles, so the result is built from
            // axis-aligned rectangles; an empty intersection leaves the path empty.
            RectangleF[] scans = cuttedShape.GetRegionScans(new Matrix());
            GraphicsPath cuttedShapePath = new GraphicsPath();

            if(scans.Length > 0)
                cuttedShapePath.AddRectangles(cuttedShape.GetRegionScans(new Matrix()));

            return GetDeNormalizedShape(cuttedShapePath, preferedCorners);
        }

        /// <summary>
        /// The rotation is 270 degrees about the origin, not about the shape's center, and is done
        /// on a clone. The caller's path, used later for brush and border, stays unchanged, and the
        /// -270 rotation in GetDeNormalizedShape puts the result back in place.
        /// </summary>
        private static GraphicsPath GetNormalizedShape(GraphicsPath shapePath,RectangleCorners preferedCorners)
        {
            switch (preferedCorners)
            {
                case RectangleCorners.Top:
                case RectangleCorners.Bottom:
                    return shapePath;
                case RectangleCorners.Left:
                case RectangleCorners.Right:
                    {
                        Matrix matrix = new Matrix();
                        GraphicsPath normalizedPath = (GraphicsPath) shapePath.Clone();
                        matrix.Rotate(270);
                        normalizedPath.Transform(matrix);
                        return normalizedPath;
                    }

                default:
                    return shapePath;
            }
        }

        private static GraphicsPath GetDeNormalizedShape(GraphicsPath cuttedShapePath, RectangleCorners preferedCorners)
        {
            switch (preferedCorners)
            {
                case RectangleCorners.Top:
                case RectangleCorners.Bottom:
                    return cuttedShapePath;
                case RectangleCorners.Left:
                case RectangleCorners.Right:
                    {
                        Matrix matrix = new Matrix();
                        GraphicsPath normalizedPath = (GraphicsPath)cuttedShapePath.Clone();
                        matrix.Rotate(-270);
                        normalizedPath.Transform(matrix);
                        return normalizedPath;
                    }

                default:
                    return cuttedShapePath;
            }
        }

        private static void RenderBorder(
            Graphics graphics,
            Shape shape,
            GraphicsPath shapePath,
            ShapeFormat shapeFormat,
            Border border,
            DrawShapeContext context)
        {
            if(!border.Enabled)
                return;

            GraphicsState state = graphics.Save();
            try
            {
                // Square-cornered rectangles get their border without antialiasing, as in
                // RenderFill.
                if (shape is RectangleShape && shapeFormat.Border.Radius == 0)
                {
                    graphics.SmoothingMode = SmoothingMode.None;
                }

                // The pen is built from an enlarged copy of the path, while the stroke itself
                // still follows the unscaled path.
                GraphicsPath borderPenPath = GetBorderPenPath(graphics, border, shapePath);

                using (Pen pen = border.GetPen(graphics, borderPenPath))
                {
                    graphics.DrawPath(pen, shapePath);
                }
            }
            finally 
            {
                graphics.Restore(state);
            }
        }

        /// <summary>
        /// Scales a copy of the path about the center of its bounds so that each dimension grows by
        /// the border width, matching the outer edge of a stroke centered on the path. For bounds
        /// 100 wide and a 4 pixel border, the scale is 1.04 and the copy reaches 2 pixels past each
        /// side.
        /// </summary>
        private static GraphicsPath GetBorderPenPath(Graphics graphics, Border border, GraphicsPath shapePath)
        {
            float borderWidth = border.GetWidthInPixels(graphics);
            RectangleF bounds = shapePath.GetBounds();

            float gradientWidth = bounds.Width + borderWidth;
            // Bounds with zero width or height keep a scale of 1 on that axis.
            float xScale = bounds.Width > 0 ? gradientWidth/bounds.Width : 1f;

            float gradientHeight = bounds.Height + borderWidth;
            float yScale = bounds.Height > 0 ? gradientHeight/bounds.Height : 1f;
            float translatedX = (float)(bounds.X + bounds.Width / 2);
            float translatedY = (float)(bounds.Y + bounds.Height / 2);

            Matrix matrix = new Matrix();
            // Moving to the center, scaling, then moving back, each applied to the path in turn,
            // makes the scale happen about the center.
            matrix.Translate(-translatedX, -translatedY);

            GraphicsPath borderShape = shapePath.Clone() as GraphicsPath;
            borderShape.Transform(matrix);
            matrix.Reset();
            matrix.Scale(xScale, yScale);
            borderShape.Transform(matrix);
            matrix.Reset();
            matrix.Translate(translatedX, translatedY);

            borderShape.Transform(matrix);
            return borderShape;
        }

        private static void RenderShadow(Graphics graphics, Shape shape, ShapeFormat shapeFormat, Shadow shadow)
        {
            if (!shadow.Show)
                return;

            GraphicsPath shadowPath = GetShadowPath(shape, shapeFormat);
            Brush shadowBrush = shadow.Interior.GetBrush(shadowPath);

            // Graphics.Transform returns a copy, so the shifted matrix is assigned back, and the
            // saved clone is put back after the fill.
            Matrix graphicsMatrix = graphics.Transform.Clone();
            Matrix shadowMatrix = graphics.Transform;
            Point translatePoint = GetTranslatePoint(shadow);
            shadowMatrix.Translate(
                TransformPointWidthToPixelWidth(graphics, translatePoint.X),
                TransformPointWidthToPixelWidth(graphics, translatePoint.Y));
            
            graphics.Transform = shadowMatrix;
            graphics.FillPath(shadowBrush, shadowPath);

            graphics.Transform = graphicsMatrix;
        }

        private static float TransformPointWidthToPixelWidth(Graphics graphics, float pointWidth)
        {
            // A point is 1/72 inch, so at 96 DPI a 3 point width gives 4 pixels; results are
            // rounded to whole pixels.
            float pixelWidth = graphics.DpiX * pointWidth / PointDpi;
            return (float)Math.Round(pixelWidth);
        }

        private static Point GetTranslatePoint(Shadow shadow)
        {
            // The angle in degrees is converted to radians. The root two factor makes a 45 degree
            // shadow move Distance on each axis, so Distance 3 at 45 degrees gives (3, 3).
            float distance = SqrtTwo * shadow.Distance;
            float angle = (float)(0.017453292519943295 * shadow.Angle);

            int pointX = (int)Math.Round(distance * Math.Cos(angle));
            int pointY = (int)Math.Round(distance * Math.Sin(angle));

            return new Point(pointX,pointY);
        }
    }
}
