/*
 * Reads bits 0 and 1 of the first 16-bit word as label and shadow flags; a word of 0x0002 gives
 * shadows without labels.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A radar chart group.
    /// </summary>
    internal class ChartRadarRecord : BiffBaseRecord
    {
        public ChartRadarRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            HasLabels = (IntegerHelper.getInt2(d, 0) & 0x1) != 0;
            HasShadows = (IntegerHelper.getInt2(d, 0) & 0x2) != 0;
        }

        public bool HasLabels { get; private set; }
        public bool HasShadows { get; private set; }
    }
}
