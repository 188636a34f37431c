/*
 * Decodes a scatter or bubble group from three 16-bit words: the bubble size ratio as read, the
 * bubble size kind, and a flags word whose bits 0 to 2 give bubbles, negative bubbles and shadow.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A scatter or bubble chart group.
    /// </summary>
    internal class ChartScatterRecord : BiffBaseRecord
    {
        public ChartScatterRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            BubbleSizeRatio = IntegerHelper.getInt2(d, 0);
            // The enum cast accepts any number, whether or not XLChartScatterBubbleTypes names it.
            BubbleSize = (XLChartScatterBubbleTypes)IntegerHelper.getInt2(d, 2);
            IsBubbles = (IntegerHelper.getInt2(d, 4) & 0x1) != 0;
            ShowNegativeBubbles = (IntegerHelper.getInt2(d, 4) & 0x2) != 0;
            HasShadow = (IntegerHelper.getInt2(d, 4) & 0x4) != 0;
        }

        public int BubbleSizeRatio { get; private set; }
        public XLChartScatterBubbleTypes BubbleSize { get; private set; }
        public bool IsBubbles { get; private set; }
        public bool ShowNegativeBubbles { get; private set; }
        public bool HasShadow { get; private set; }
    }
}
