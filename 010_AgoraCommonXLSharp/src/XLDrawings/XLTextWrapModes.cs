namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the text word wrap parameters.
    /// </summary>
    public enum XLTextWrapModes {
        /// <summary>
        /// In-line text the wrap square
        /// </summary>
        Square = 0,
        /// <summary>
        /// In-line text, wrap tight
        /// </summary>
        ByPoints = 1,
        /// <summary>
        /// In-line does not wrap.
        /// </summary>
        None = 2,
        /// <summary>
        /// Behind or in front of text, No wrap.
        /// </summary>
        TopBottom = 3,
        /// <summary>
        /// Text wrap through
        /// </summary>
        Through = 4
    }
}
