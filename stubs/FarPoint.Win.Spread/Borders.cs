// Stand-in for FarPoint Spread's cell borders.
using System.Drawing;
using System.Drawing.Drawing2D;

namespace FarPoint.Win
{
    public interface IBorder
    {
    }

    public class ComplexBorderSide
    {
        public ComplexBorderSide(Color color, int width, DashStyle dashStyle)
        {
            Color = color;
            Width = width;
            DashStyle = dashStyle;
            Style = width <= 0 ? ComplexBorderSideStyle.None : ComplexBorderSideStyle.ThinLine;
        }

        public ComplexBorderSide(ComplexBorderSideStyle style, Color color)
        {
            Style = style;
            Color = color;
            Width = style == ComplexBorderSideStyle.None ? 0 : 1;
        }

        public Color Color { get; private set; }
        public int Width { get; private set; }
        public DashStyle DashStyle { get; private set; }
        public ComplexBorderSideStyle Style { get; private set; }
    }

    public class ComplexBorder : IBorder
    {
        public ComplexBorder(ComplexBorderSide left, ComplexBorderSide top, ComplexBorderSide right, ComplexBorderSide bottom)
        {
            Left = left;
            Top = top;
            Right = right;
            Bottom = bottom;
        }

        public ComplexBorderSide Left { get; private set; }
        public ComplexBorderSide Top { get; private set; }
        public ComplexBorderSide Right { get; private set; }
        public ComplexBorderSide Bottom { get; private set; }
    }
}
