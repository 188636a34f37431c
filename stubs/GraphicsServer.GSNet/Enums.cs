// Stand-in for the enumerations of the GraphicsServer .NET (GSNet) charting library: only the
// members the program uses.
namespace GraphicsServer.GSNet.Charting
{
    public enum ChartType
    {
        Area, Area3D, Bar, Bar3D, BubbleScatter, ClusterBar3D, ClusterColumn3D, ClusterStackedBar,
        ClusterStackedBar3D, Column, Column3D, Line, Line3D, PercentageArea, PercentageArea3D, PercentageColumn,
        PercentageColumn3D, PercentageStackedBar, PercentageStackedBar3D, Pie, Pie3D, PolarSurface,
        StackedArea, StackedArea3D, StackedBar, StackedBar3D, StackedColumn, StackedColumn3D, StockHLC,
        StockOHLC, Surface3D, Scatter, ClusterBar, Radar, Surface
    }
    public enum AngularUnits { Degrees, Radians }
    public enum AxisMode { Linear, Category }
    public enum AxisScaleType { Linear, Logarithmic }
    public enum BackgroundType { Simple, Gradient, Image }
    public enum BorderType { None, Simple, ThreeD }
    public enum LegendBoxAlignment { Left, Center, Right }
    public enum LegendBoxMode { Automatic, Custom }
    public enum MarkerType { Default, Bar, LineMark, Marker, PieMark, RadarSeries }
    public enum PieLabelLocation { None, All }
    public enum PolarAxisPositionType { North, East, South, West }
    public enum Projection { Parallel, Perspective }
    public enum RotationDirection { Clockwise, CounterClockwise }
    public enum SymbolPattern { BDiagonalDottedLine, FDiagonalDottedLine, PlusSignDottedLine, Until, X }
    public enum SymbolShape { Circle, Diamond, Square, TriangleUpPointing }
    public enum SymbolType { Shape, Pattern }
    public enum TickDrawStyle { None, AxisLeft, AxisRight }
    public enum TickMode { Enabled, Disabled }
}

namespace GraphicsServer.GSNet.SeriesData
{
    public enum SeriesComponent { X, Y, A, B, Open, High, Low, Close }
}
