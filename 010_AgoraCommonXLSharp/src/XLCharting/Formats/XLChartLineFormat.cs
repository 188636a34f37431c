/*
 * Holds the line settings of a chart element: color, pattern, weight and whether ticks are drawn.
 * Only code in the same assembly can create it or set values; others only read them.
 */
using System.Drawing;

namespace Agora.Common.XLSharp.XLCharting.Formats
{
  public class XLChartLineFormat
  {
    private XLChartLineFormatPatterns _pattern;
    private XLChartLineFormatWeights _weight;
    private bool _isDrawTick;
    /// <summary>
    /// Color starts as black, while pattern, weight and the tick flag start at their type defaults.
    /// </summary>
    private Color _color = Color.Black;

    internal XLChartLineFormat()
    {
    }

    public Color Color
    {
      get { return _color; }
      internal set { _color = value; }
    }

    public XLChartLineFormatPatterns Pattern
    {
      get { return _pattern; }
      internal set { _pattern = value; }
    }

    public XLChartLineFormatWeights Weight
    {
      get { return _weight; }
      internal set { _weight = value; }
    }

    public bool IsDrawTick
    {
      get { return _isDrawTick; }
      internal set { _isDrawTick = value; }
    }
  }
}
