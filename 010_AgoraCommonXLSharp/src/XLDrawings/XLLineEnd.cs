/*
 * Six line-end shapes numbered from None 0 to Open 5, with no gaps.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLLineEnd {
        None = 0,
        Arrow = 1,
        ArrowStealth = 2,
        Diamond = 3,
        Oval = 4,
        Open = 5,
    }
}
