namespace Agora.Common.XLSharp.XLCharting {
    /// <summary>
    /// Specifies the data types.
    /// </summary>
    public enum XLChartSeriesDataTypes {

        /// <summary>
        /// Dates
        /// </summary>
        Date = 0,
        /// <summary>
        /// Numbers
        /// </summary>
        Numeric = 1,
        /// <summary>
        /// Sequences
        /// </summary>
        Sequence = 2,
        /// <summary>
        /// Text
        /// </summary>
        Text = 3,

    }
}
