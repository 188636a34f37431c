namespace Agora.Common.XLSharp.XLCharting.Formats {
    /// <summary>
    /// Types of text rotations.
    /// </summary>
    public enum XLChartTextRotation {
        /// <summary>
        /// Horizontal text.
        /// </summary>
        Horizontal = 0,
        /// <summary>
        /// Up 90 degree text.
        /// </summary>
        Up90 = 90,
        /// <summary>
        /// Down at 180 degree text.
        /// </summary>
        Down180 = 180,
        /// <summary>
        /// Down text
        /// </summary>
        Down = -90
    }
}
