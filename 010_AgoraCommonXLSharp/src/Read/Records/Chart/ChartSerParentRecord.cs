using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The series a trend line or error bar belongs to.
    /// </summary>
    internal class ChartSerParentRecord : BiffBaseRecord
    {
        public ChartSerParentRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            Series = IntegerHelper.getInt2(d, 0);
        }

        public int Series { get; private set; }
    }
}
