/*
 * Holds how chart data markers look: marker type, line size, an auto-marker flag, and a foreground
 * and background each kept both as an index and as a Color, with a flag for each saying it is
 * none. Only the assembly can construct it or assign values; callers just read them.
 */
using System.Drawing;

namespace Agora.Common.XLSharp.XLCharting.Formats
{
  public class XLChartMarkerFormat
  {
    private int _backgroundIndex;
    private int _foregroundIndex;
    private XLChartMarkerFormatTypes _markerType;
    private bool _isBackgroundNone;
    private bool _isForegroundNone;
    private int _lineSize;
    private bool _isAutoMarker;

    /// <summary>
    /// Both colors start as black while the indexes start at zero, and nothing here keeps an index
    /// and its Color in step, so the code filling this object must set both.
    /// </summary>
    private Color _background = Color.Black;
    private Color _foreground = Color.Black;

    internal XLChartMarkerFormat()
    {
    }

    public int BackgroundIndex
    {
      get { return _backgroundIndex; }
      internal set { _backgroundIndex = value; }
    }

    public int ForegroundIndex
    {
      get { return _foregroundIndex; }
      internal set { _foregroundIndex = value; }
    }

    public bool IsAutoMarker
    {
      get { return _isAutoMarker; }
      internal set { _isAutoMarker = value; }
    }

    public Color Background
    {
      get { return _background; }
      internal set { _background = value; }
    }

    public Color Foreground
    {
      get { return _foreground; }
      internal set { _foreground = value; }
    }

    public XLChartMarkerFormatTypes MarkerType
    {
      get { return _markerType; }
      internal set { _markerType = value; }
    }

    public bool IsBackgroundNone
    {
      get { return _isBackgroundNone; }
      internal set { _isBackgroundNone = value; }
    }

    public bool IsForegroundNone
    {
      get { return _isForegroundNone; }
      internal set { _isForegroundNone = value; }
    }

    public int LineSize
    {
      get { return _lineSize; }
      internal set { _lineSize = value; }
    }
  }
}
