namespace Agora.Athena.Formatting
{
    /// <summary>
    /// Options for aligning text vertically or horizontally
    /// </summary>
    public enum AthenaAlignments
    {
        /// <summary>
        /// Top in a vertical alignment or Left in a horizontal alignment
        /// </summary>
        Near,

        /// <summary>
        /// Middle in a vertical alignment or Middle in a horizontal alignment
        /// </summary>
        Center,

        /// <summary>
        /// Bottom in a vertical alignment or Right in a horizontal alignment
        /// </summary>
        Far,

        /// <summary>
        /// Auto aligned, this usually means right for numbers and Left for strings.
        /// </summary>
        Auto
    }
}
