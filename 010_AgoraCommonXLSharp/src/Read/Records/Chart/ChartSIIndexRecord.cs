using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Which kind of series data the following cached values are.
    /// </summary>
    internal class ChartSIIndexRecord : BiffBaseRecord
    {
        public ChartSIIndexRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            Index = IntegerHelper.getInt2(d, 0);
        }

        public int Index { get; private set; }
    }
}
