namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// How a shape is shown in black-and-white display or print modes (the drawing bwMode values).
    /// </summary>
    public enum XLBlackAndWhiteModes {
        Colour = 0,
        Automatic = 1,
        GrayScale = 2,
        LightGrayScale = 3,
        InverseGray = 4,
        GrayOutline = 5,
        BlackTextLine = 6,
        HighContrast = 7,
        Black = 8,
        White = 9,
        DontShow = 10
    }
}
