/*
 * Parses the chart 3D record from its raw data in the constructor: six two-byte values at offsets
 * 0 to 10 and a flag word at offset 12, whose bits are read into four booleans.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The 3D view of a chart: rotation, elevation, perspective and the sizes of depth and gap.
    /// </summary>
    internal class Chart3DRecord : BiffBaseRecord
    {
        public Chart3DRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            Rotation = IntegerHelper.getInt2(d, 0);
            // The cast to short reads the two bytes as signed, so elevation can be negative; 65526
            // becomes -10.
            Elevation = (short)IntegerHelper.getInt2(d, 2);
            DistanceToEye = IntegerHelper.getInt2(d, 4);
            Height = IntegerHelper.getInt2(d, 6);
            Depth = IntegerHelper.getInt2(d, 8);
            Gap = IntegerHelper.getInt2(d, 10);
            // Each flag reads the same word at offset 12 again and tests one bit: 0x1, 0x2, 0x4
            // and 0x20.
            IsPerspective = (IntegerHelper.getInt2(d, 12) & 0x1) != 0;
            IsCluster = (IntegerHelper.getInt2(d, 12) & 0x2) != 0;
            IsScaling = (IntegerHelper.getInt2(d, 12) & 0x4) != 0;
            IsTwoDWalls = (IntegerHelper.getInt2(d, 12) & 0x20) != 0;
        }

        public int Rotation { get; private set; }
        public int Elevation { get; private set; }
        public int DistanceToEye { get; private set; }
        public int Height { get; private set; }
        public int Depth { get; private set; }
        public int Gap { get; private set; }
        public bool IsPerspective { get; private set; }
        public bool IsCluster { get; private set; }
        public bool IsScaling { get; private set; }
        public bool IsTwoDWalls { get; private set; }
    }
}
