/*
 * Three perspective kinds with no gaps in the values: Absolute 0, Shape 1, Drawing 2.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLPerspectiveTypes {
        Absolute=0,
        Shape = 1,
        Drawing = 2
    }
}
