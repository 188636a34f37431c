/*
 * Turns the settings of a chart's additional graphics into things that can be drawn, and draws
 * them with GDI+. Label resolves its colour once, through the colour table, when it is built.
 * Arrow works out its end point from its start, length and angle. The static DrawingObjects
 * methods draw both, and create and dispose a brush, pen or string format on each call.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Torvodex.onVision.Forms.Colors;
using Torvodex.onVision.SpreadsheetDialogs.ChartAdditionalGraphics.Model;

namespace Torvodex.onVision.SpreadsheetDialogs.ChartAdditionalGraphics.ChartDrawingObjects
{
    /// <summary>A label to draw: its settings, text, colour and centre point.</summary>
    public class Label
    {
        private readonly LabelInfo _labelInfo;
        private readonly Color _color;

        public Label(LabelInfo labelInfo, IColorTable colorTable)
        {
            _labelInfo = labelInfo;
            // The colour is looked up only here and then kept, so a later change to
            // labelInfo.Color does not change this label.
            _color = colorTable.GetColor(labelInfo.Color);
            // Text starts empty and stays so until the caller sets it.
            Text = String.Empty;
        }

        public LabelInfo LabelInfo
        {
            get { return _labelInfo; }
        }

        public Color Color
        {
            get { return _color; }
        }

        public string Text { get; set; }

        /// <summary>The centre of the label.</summary>
        public Point Loacation { get; set; }
    }

    /// <summary>The trend arrow: it starts at Start and runs Length pixels at Angel degrees (0 = right, counter-clockwise).</summary>
    public class Arrow
    {
        public Arrow(Point start, float length, double angel, Color color, float width)
        {
            Start = start;
            Length = length;
            Angel = angel;
            Color = color;
            Width = width;
        }

        public Point Start { get; set; }
        public float Length { get; set; }
        public double Angel { get; set; }
        public Color Color { get; set; }
        public float Width { get; set; }

        public PointF End
        {
            get
            {
                // The angle is converted from degrees to radians.
                double rad = Angel * Math.PI / 180.0;
                // Y is subtracted because screen Y grows downward, so positive angles point up.
                // For example, Start (10, 50), Length 20 and Angel 90 give End at about (10, 30),
                // which is 20 pixels straight up.
                return new PointF((float)(Start.X + Length * Math.Cos(rad)), (float)(Start.Y - Length * Math.Sin(rad)));
            }
        }
    }

    /// <summary>Draws the labels and arrows of a chart's additional graphics.</summary>
    public static class DrawingObjects
    {
        /// <summary>Draws the label's text centred on its location.</summary>
        public static void DrawLabel(Graphics graphics, Label label)
        {
            using (StringFormat format = new StringFormat())
            using (Brush brush = new SolidBrush(label.Color))
            {
                format.Alignment = StringAlignment.Center;
                // Centring the text on both axes makes Loacation the middle of the text's box, not
                // its top-left corner.
                format.LineAlignment = StringAlignment.Center;
                graphics.DrawString(label.Text, label.LabelInfo.Font, brush, label.Loacation.X, label.Loacation.Y, format);
            }
        }

        public static void DrawArrow(Graphics graphics, Arrow arrow)
        {
            // The width is scaled from 96 dpi to the device's vertical dpi. A width of 2 on a 144
            // dpi device gives a 3-pixel pen, and at 96 dpi it stays at 2.
            using (Pen pen = new Pen(arrow.Color, arrow.Width * graphics.DpiY / 96.0f))
            {
                // Only the end cap is set, so the arrow head sits at End and Start stays a plain
                // line end.
                pen.EndCap = LineCap.ArrowAnchor;
                graphics.DrawLine(pen, arrow.Start, arrow.End);
            }
        }
    }
}
