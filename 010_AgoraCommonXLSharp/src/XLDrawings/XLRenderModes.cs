/*
 * Three render modes with no gaps in the values: Full 0, WireFrame 1, BoundingCube 2.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLRenderModes {
        Full = 0,
        WireFrame = 1,
        BoundingCube = 2
    }
}
