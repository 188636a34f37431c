using Torvodex.onVision.Forms.Chart.Interfaces.Renderers;
using Torvodex.onVision.Forms.Chart.Shapes;

namespace Torvodex.onVision.Forms.Chart.Renderers
{
    /// <summary>
    /// The chart a shape is drawn in: where the value axis crosses (value and pixel offset) and
    /// whether values grow vertically.
    /// </summary>
    public class DrawShapeContext : IDrawShapeContext
    {
        public DrawShapeContext()
        {
            VerticalDirection = true;
        }

        public DrawShapeContext(double axisCrossesAt, double axisCrossesAtPixelOffset, bool verticalDirection)
        {
            AxisCrossesAt = axisCrossesAt;
            AxisCrossesAtPixelOffset = axisCrossesAtPixelOffset;
            VerticalDirection = verticalDirection;
        }

        public RectangleCorners PreferedCorners { get; set; }

        public double AxisCrossesAt { get; set; }

        public double AxisCrossesAtPixelOffset { get; set; }

        public bool VerticalDirection { get; set; }
    }
}
