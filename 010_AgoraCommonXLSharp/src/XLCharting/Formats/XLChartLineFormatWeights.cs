using System;

namespace Agora.Common.XLSharp.XLCharting.Formats {
    /// <summary>
    /// Specifies the thicknesses of chart object lines.
    /// </summary>
    public enum XLChartLineFormatWeights {
        /// <summary>
        /// Single pixel.
        /// </summary>
        Hairline = -1,
        /// <summary>
        /// Hairline is -1, so a weight cannot be read as an unsigned index starting at zero.
        /// </summary>
        Narrow = 0,
        Medium = 1,
        Wide = 2
    }



}
