/*
 * Holds an error bar record as its base record only; none of its data is read into properties.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Error bars of a series.
    /// </summary>
    internal class ChartSerAuxErrBarRecord : BiffBaseRecord
    {
        public ChartSerAuxErrBarRecord(BiffRecord record) : base(record)
        {
        }

    }
}
