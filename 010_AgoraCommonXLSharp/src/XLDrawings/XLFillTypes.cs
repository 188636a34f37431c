namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// The kind of fill of a shape (the drawing fillType values).
    /// </summary>
    public enum XLFillTypes {
        Solid = 0,
        Pattern = 1,
        Texture = 2,
        Picture = 3,
        Shade = 4,
        ShadeCenter = 5,
        ShadeShape = 6,
        ShadeScale = 7,
        ShadeTitle = 8,
        Background = 9
    }
}
