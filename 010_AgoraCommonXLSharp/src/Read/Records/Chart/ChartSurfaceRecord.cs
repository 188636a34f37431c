/*
 * Reads bits 0 and 1 of the first 16-bit word as the fill and Phong shading flags of a surface
 * group; 0x0001 gives a filled surface without shading.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A surface chart group.
    /// </summary>
    internal class ChartSurfaceRecord : BiffBaseRecord
    {
        public ChartSurfaceRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            IsFillSurface = (IntegerHelper.getInt2(d, 0) & 0x1) != 0;
            Is3DPhongShade = (IntegerHelper.getInt2(d, 0) & 0x2) != 0;
        }

        public bool IsFillSurface { get; private set; }
        public bool Is3DPhongShade { get; private set; }
    }
}
