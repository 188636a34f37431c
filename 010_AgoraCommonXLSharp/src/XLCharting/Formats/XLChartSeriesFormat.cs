/*
 * Holds three series display flags for shadow, 3D bubbles and smoothed lines, all false by
 * default; only code inside the assembly can create this object or change them.
 */
namespace Agora.Common.XLSharp.XLCharting.Formats
{
  public class XLChartSeriesFormat
  {
    private bool _isSmoothedLine;
    private bool _is3DBubbles;
    private bool _hasShadow;

    internal XLChartSeriesFormat()
    {
    }

    public bool HasShadow
    {
      get { return _hasShadow; }
      internal set { _hasShadow = value; }
    }

    public bool Is3DBubbles
    {
      get { return _is3DBubbles; }
      internal set { _is3DBubbles = value; }
    }

    public bool IsSmoothedLine
    {
      get { return _isSmoothedLine; }
      internal set { _isSmoothedLine = value; }
    }
  }
}
