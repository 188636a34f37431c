namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies were the callout line should meet the textbox.
    /// </summary>
    public enum XLCalloutDrops {
        /// <summary>
        /// Specified 3 is the only drop that depends on another setting.
        /// </summary>
        Top = 0,
        Center = 1,
        Bottom = 2,
        Specified = 3
    }
}
