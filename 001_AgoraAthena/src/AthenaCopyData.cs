/*
 * Holds data for copy and paste. AthenaCopyData keeps one cell's formula, style index, format
 * index and value. AthenaCopyDataRange arranges these in a two-dimensional array indexed by row
 * and column.
 */
using System;
using Agora.Common;
using Agora.Athena.Datasources;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Athena
{
    /// <summary>
    /// Used for copy paste
    /// </summary>
    struct AthenaCopyDataRange
    {
        public AthenaCopyData[,] Data;

        public AthenaCopyDataRange(int rows, int columns)
        {
            // Every slot starts as null until a copy fills it.
            Data = new AthenaCopyData[rows, columns];
        }
    }

    /// <summary>
    /// Used for copy paste
    /// </summary>
    class AthenaCopyData
    {
        public String Formula;
        public int Style;
        public int Format;
        public Object Value;

        public AthenaCopyData(String formula, int style, int format, Object value)
        {
            Format = format;
            Style = style;
            Formula = formula;
            Value = value;
        }
    }
}
