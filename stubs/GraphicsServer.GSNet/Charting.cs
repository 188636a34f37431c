// Stand-in for the GraphicsServer .NET (GSNet) charting classes: a chart model holding what the
// program sets, with no renderer behind it; Export writes a blank image of the chart's size.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Globalization;
using System.Windows.Forms;
using GraphicsServer.GSNet.SeriesData;

namespace GraphicsServer.GSNet.Charting
{
    public class GSNetWinChart : Control
    {
        private Chart _chart = new Chart();
        public GSNetWinChart() { _chart.Owner = this; }
        public Chart Chart { get { return _chart; } }
    }

    public class Chart
    {
        internal Control Owner;
        private List<SeriesDrawing> _drawings = new List<SeriesDrawing>();
        private List<Annotation> _annotations = new List<Annotation>();
        public ChartType ChartType { get; set; }
        public Grid Grid { get; } = new Grid();
        public Legend Legend { get; } = new Legend();
        public Border Border { get; } = new Border();
        public Annotation ChartTitle { get; } = new Annotation();
        public List<SeriesDrawing> SeriesDrawingList { get { return _drawings; } }
        public List<Annotation> AnnotationList { get { return _annotations; } }
        public SeriesDrawing GetSeriesDrawing(int index) { return _drawings[index]; }
        public int GetSeriesCount() { return _drawings.Count; }
        public void RemoveAllSeries() { _drawings.Clear(); }
        /// <summary>
        /// Empty in this stub, unlike GSNet, which computes the chart's layout. Grid, Legend and
        /// Annotation sizes and locations stay as the program set them.
        /// </summary>
        public void RecalcLayout() { }
        public void ReconcileDataAndRecalcForCodeGen() { }

        public void Export(string filename, ImageFormat format)
        {
            // The image takes the owning control's size, or 1 by 1 pixel where there is no owner
            // or its width or height is zero.
            Size size = Owner != null && Owner.Width > 0 && Owner.Height > 0 ? Owner.Size : new Size(1, 1);
            using (Bitmap bitmap = new Bitmap(size.Width, size.Height))
            {
                using (Graphics g = Graphics.FromImage(bitmap)) g.Clear(Color.White);
                bitmap.Save(filename, format);
            }
        }
    }

    public class Grid
    {
        public Axis2DLinear AxisX { get; } = new Axis2DLinear();
        public Axis2DLinear AxisXPrime { get; } = new Axis2DLinear();
        public Axis2DLinear AxisY { get; } = new Axis2DLinear();
        public Axis2DLinear AxisYPrime { get; } = new Axis2DLinear();
        public Axis3DLinear Axis3DX { get; } = new Axis3DLinear();
        public Axis3DLinear Axis3DY { get; } = new Axis3DLinear();
        public Axis3DLinear Axis3DZ { get; } = new Axis3DLinear();
        public AxisAngular AxisAngular { get; } = new AxisAngular();
        public AxisPie AxisPie { get; } = new AxisPie();
        public Cage Cage { get; } = new Cage();
        public Background Background { get; } = new Background();
        public Background AxisBackground { get; } = new Background();
        public bool AxisBackgroundEnabled { get; set; }
        public int MarginAxisLeft { get; set; }
        public int MarginAxisRight { get; set; }
        public int MarginAxisTop { get; set; }
        public int MarginAxisBottom { get; set; }
        public Size Size { get; set; }
        public Point Location { get; set; }
    }

    public class Cage
    {
        public CageRotation Rotation { get; } = new CageRotation();
        public Wall WallBack { get; } = new Wall();
        public Wall WallLeft { get; } = new Wall();
        public Wall WallBottom { get; } = new Wall();
    }

    public class CageRotation
    {
        public Projection ProjectionType { get; set; }
        public int XAxisRotation { get; set; }
        public int YAxisRotation { get; set; }
        public int ZAxisRotation { get; set; }
    }

    public class Wall
    {
        public bool IsVisible { get; set; } = true;
        public Background InteriorBackground { get; } = new Background();
    }

    public class TextFormat
    {
        public Font Font { get; set; }
        public Color Color { get; set; }
        public int RotateAngle { get; set; }
        public StringAlignment HorizontalAlignment { get; set; }
        public StringAlignment VerticalAlignment { get; set; }
        public StringTrimming TextTrimmingMode { get; set; }
        public TextRenderingHint TextRenderingMode { get; set; }
        public bool AutoAdjustAlignment { get; set; }
    }

    public class LineProperties
    {
        public Color Color { get; set; }
        public DashStyle DashStyle { get; set; }
    }

    public class Legend
    {
        public bool IsVisible { get; set; }
        public LegendBoxMode BoxMode { get; set; }
        public LegendBoxAlignment BoxAlignment { get; set; }
        public Size BoxSize { get; set; } = new Size(10, 10);
        public Point Location { get; set; }
        public Size Size { get; set; }
        public bool DisplayHorizontal { get; set; }
        public bool AutoTextColor { get; set; }
        public int NumberOfColumns { get; set; }
        public int MarginTop { get; set; }
        public int MarginBottom { get; set; }
        public int MarginLeft { get; set; }
        public int MarginRight { get; set; }
        public TextFormat TextFormat { get; } = new TextFormat();
    }

    public class Border
    {
        public BorderType BorderType { get; set; }
        public Color SimpleColor { get; set; }
        public int SimpleWidth { get; set; }
        public int SimpleTransparency { get; set; }
    }

    public class Background
    {
        public BackgroundType BackgroundType { get; set; }
        public Color Color { get; set; }
        public int Transparency { get; set; }
    }

    public class Annotation
    {
        public string Text { get; set; }
        public Size Size { get; set; }
        public Point Location { get; set; }
        public TextFormat TextFormat { get; } = new TextFormat();
        public Background Background { get; } = new Background();
    }

    public class AxisBase
    {
        public TextFormat LabelProperties { get; } = new TextFormat();
        public Series LabelSeries { get; set; } = new Series();
        public string LabelFormatMask { get; set; }
        public int LabelOffset { get; set; }
        public Color Color { get; set; }
        public bool AxisLineVisible { get; set; } = true;
        public AxisScaleType AxisScale { get; set; }
        public AxisMode AxisMode { get; set; }
        public bool GridLinesOn { get; set; }
        public bool MinorGridLinesOn { get; set; }
        public LineProperties GridLineProperties { get; } = new LineProperties();
        public LineProperties MinorGridLineProperties { get; } = new LineProperties();
        public double MaxAxisValueUser { get; set; }
        public double MinAxisValueUser { get; set; }
        public int MajorTickCount { get; set; }
        public double MajorTickInterval { get; set; }
        public int MinorTicks { get; set; }
        public int TickSize { get; set; }
        public TickMode TickMode { get; set; }
        public TickDrawStyle TickDrawStyle { get; set; }
        public int BarGap { get; set; }
        public int BarOverlap { get; set; }

        /// <summary>The largest value the axis shows: the user maximum.</summary>
        public double GetActiveMaxValue()
        {
            return MaxAxisValueUser;
        }
    }

    public class Axis2DLinear : AxisBase
    {
    }

    public class Axis3DLinear : AxisBase
    {
    }

    public class AxisAngular : AxisBase
    {
        public RotationDirection RotationDirection { get; set; }
        public AngularUnits AngularUnits { get; set; }
    }

    public class AxisPie : AxisBase
    {
        private Dictionary<int, object> _labels = new Dictionary<int, object>();
        public RotationDirection Direction { get; set; }
        public PolarAxisPositionType StartPosition { get; set; }
        public void SetUserLabel(int index, object label) { _labels[index] = label; }
    }

    public class Symbol
    {
        public SymbolType Type { get; set; }
        public SymbolShape Shape { get; set; }
        public SymbolPattern Pattern { get; set; }
        public Color PatternColor { get; set; }
        public int Size { get; set; }
        public bool OutlineEnabled { get; set; }
        public Background Background { get; } = new Background();
    }

    public class SeriesDrawing
    {
        private Series _series;
        private Dictionary<int, Background> _pointFills = new Dictionary<int, Background>();
        private Dictionary<int, Symbol> _pointSymbols = new Dictionary<int, Symbol>();
        private Dictionary<int, int> _pointExplode = new Dictionary<int, int>();
        private Dictionary<int, string> _markerLabels = new Dictionary<int, string>();
        private List<int> _hidden = new List<int>();

        public SeriesDrawing(Series series) { _series = series; }
        public Series GetSeries() { return _series; }

        public string SeriesName { get { return _series.SeriesName; } }
        public MarkerType MarkerType { get; set; }
        public Background MarkerFill { get; } = new Background();
        public LineProperties MarkerLine { get; } = new LineProperties();
        public bool MarkerOutlineEnabled { get; set; }
        public bool MarkerLabelsOn { get; set; }
        public Symbol Symbol { get; } = new Symbol();
        public bool SymbolsOn { get; set; }
        public bool LinesOn { get; set; }
        public bool DisplayInLegend { get; set; } = true;
        public bool MapToXPrime { get; set; }
        public bool MapToYPrime { get; set; }
        public int Pie3DRotation { get; set; }
        public PieLabelLocation PieLabelLocation { get; set; }
        public double PieSize { get; set; } = 100;
        public int DoughnutThickness { get; set; }
        public int CandleStickBoxWidth { get; set; }
        public Color ColorCloseHigher { get; set; }
        public Color ColorCloseLower { get; set; }
        public int TickWidthHigh { get; set; }
        public int TickWidthLow { get; set; }
        public int TickWidthClose { get; set; }

        public void SetDataPointMarkerFill(int point, Background fill) { _pointFills[point] = fill; }
        public void SetDataPointSymbol(int point, Symbol symbol) { _pointSymbols[point] = symbol; }
        public void SetDataPointExplode(int point, int distance) { _pointExplode[point] = distance; }
        public void SetUserMarkerLabel(int point, string label) { _markerLabels[point] = label; }
        public void HideDataPoint(int point) { if (!_hidden.Contains(point)) _hidden.Add(point); }
    }
}

namespace GraphicsServer.GSNet.SeriesData
{
    /// <summary>
    /// The values of one series by component (X, Y, A, B, open, high, low, close) and point index.
    /// </summary>
    public class Series
    {
        private Dictionary<SeriesComponent, SortedDictionary<int, object>> _values = new Dictionary<SeriesComponent, SortedDictionary<int, object>>();

        public string SeriesName { get; set; }

        private SortedDictionary<int, object> Component(SeriesComponent component)
        {
            SortedDictionary<int, object> values;
            if (!_values.TryGetValue(component, out values))
            {
                values = new SortedDictionary<int, object>();
                _values[component] = values;
            }
            return values;
        }

        public void SetValue(SeriesComponent component, int index, object value)
        {
            Component(component)[index] = value;
        }

        /// <summary>The value as a number; a missing or non-numeric value gives 0.</summary>
        public double GetValue(SeriesComponent component, int index)
        {
            object value;
            if (!Component(component).TryGetValue(index, out value) || value == null) return 0;
            double result;
            return double.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, out result) ? result : 0;
        }

        public string GetLabel(SeriesComponent component, int index)
        {
            object value;
            return Component(component).TryGetValue(index, out value) && value != null ? value.ToString() : "";
        }

        /// <summary>One more than the highest index set.</summary>
        public int DataPointCount(SeriesComponent component)
        {
            SortedDictionary<int, object> values = Component(component);
            int count = 0;
            foreach (int index in values.Keys) count = index + 1;
            return count;
        }

        public void FindMinMaxValues(SeriesComponent component, int start, int count, out double min, out double max)
        {
            min = double.MaxValue;
            max = double.MinValue;
            for (int i = start; i < start + count; i++)
            {
                double value = GetValue(component, i);
                if (value < min) min = value;
                if (value > max) max = value;
            }
            if (count <= 0) { min = 0; max = 0; }
        }
    }
}
