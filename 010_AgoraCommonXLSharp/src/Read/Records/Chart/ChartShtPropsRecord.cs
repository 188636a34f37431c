/*
 * Keeps the chart sheet properties record as its base record; no properties are decoded from its
 * data.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Properties of the chart sheet.
    /// </summary>
    internal class ChartShtPropsRecord : BiffBaseRecord
    {
        public ChartShtPropsRecord(BiffRecord record) : base(record)
        {
        }

    }
}
