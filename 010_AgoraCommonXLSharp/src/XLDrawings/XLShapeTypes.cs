/*
 * Five drawing object kinds without explicit values, so Shape is 0 and Chart is 4.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLShapeTypes {
        Shape,
        Textbox,
        CellComment,
        Image,
        Chart
    }
}
