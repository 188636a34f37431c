/*
 * Four font directions in clockwise order: Right 0, Down 1, Left 2, Up 3.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLFontDirection {
        Right = 0,
        Down = 1,
        Left = 2,
        Up = 3
    }
}
