/*
 * Three line-end lengths with no gaps in the values: Short 0, Medium 1, Long 2.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLLineEndLength {
        Short = 0,
        Medium = 1,
        Long = 2
    }
}
