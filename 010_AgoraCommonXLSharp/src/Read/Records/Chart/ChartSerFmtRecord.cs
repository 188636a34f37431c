/*
 * Reads three bits of the first 16-bit word of a series format record: 0x1 smoothed line, 0x2 3D
 * bubbles, 0x4 shadow; so 0x0003 sets the first two.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Series format flags: smoothed lines, 3D bubbles, shadow.
    /// </summary>
    internal class ChartSerFmtRecord : BiffBaseRecord
    {
        public ChartSerFmtRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            IsSmoothedLine = (IntegerHelper.getInt2(d, 0) & 0x1) != 0;
            Is3DBubbles = (IntegerHelper.getInt2(d, 0) & 0x2) != 0;
            HasShadow = (IntegerHelper.getInt2(d, 0) & 0x4) != 0;
        }

        public bool IsSmoothedLine { get; private set; }
        public bool Is3DBubbles { get; private set; }
        public bool HasShadow { get; private set; }
    }
}
