/*
 * Wraps a bar-of-pie or pie-of-pie record without decoding any of its data; only the base record
 * is kept.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A bar-of-pie or pie-of-pie chart group.
    /// </summary>
    internal class ChartBoPPoPRecord : BiffBaseRecord
    {
        public ChartBoPPoPRecord(BiffRecord record) : base(record)
        {
        }

    }
}
