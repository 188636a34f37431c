using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// One value of a series: the sheet cell it is linked to, or the value the chart holds itself
    /// (Value stays null while the cell is to be read).
    /// </summary>
    public class XLChartSeriesValue
    {
        internal XLChartSeriesValue(int sheet, int row, int column)
        {
            Sheet = sheet;
            Row = row;
            Column = column;
        }

        public int Sheet { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }
        public object Value { get; internal set; }
    }
}
