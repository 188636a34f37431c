/*
 * Holds how an axis draws its ticks and labels: tick position, major and minor tick types, label
 * text rotation with an auto flag, and a color. The constructor and setters are internal, so all
 * values come from within the assembly.
 */
using System.Drawing;

namespace Agora.Common.XLSharp.XLCharting.Formats
{
  public class XLChartTickFormat
  {
    private XLChartTickPositions _tickPosition;
    private XLChartTickTypes _majorTickType;
    private XLChartTickTypes _minorTickType;
    private int _textRotation;
    private bool _isAutoRotation;

    /// <summary>
    /// Color starts as black; the other fields keep their type defaults, so rotation is zero and
    /// auto rotation is false.
    /// </summary>
    private Color _color = Color.Black;

    internal XLChartTickFormat()
    {
    }

    public bool IsAutoRotation
    {
      get { return _isAutoRotation; }
      internal set { _isAutoRotation = value; }
    }

    public XLChartTickPositions TickPosition
    {
      get { return _tickPosition; }
      internal set { _tickPosition = value; }
    }

    public XLChartTickTypes MajorTickType
    {
      get { return _majorTickType; }
      internal set { _majorTickType = value; }
    }

    public XLChartTickTypes MinorTickType
    {
      get { return _minorTickType; }
      internal set { _minorTickType = value; }
    }

    public Color Color
    {
      get { return _color; }
      internal set { _color = value; }
    }

    public int TextRotation
    {
      get { return _textRotation; }
      internal set { _textRotation = value; }
    }
  }
}
