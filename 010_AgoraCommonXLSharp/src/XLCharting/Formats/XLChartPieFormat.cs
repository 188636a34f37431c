/*
 * Holds a pie chart's distance value, set only within the assembly and read publicly.
 */
namespace Agora.Common.XLSharp.XLCharting.Formats
{
  public class XLChartPieFormat
  {
    private int _distance;

    internal XLChartPieFormat()
    {
    }

    public int Distance
    {
      get { return _distance; }
      internal set { _distance = value; }
    }
  }
}
