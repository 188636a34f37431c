/*
 * Three styles for joining line segments: Bevel 0, Miter 1, Round 2.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLLineJoin {
        Bevel = 0,
        Miter = 1,
        Round = 2
    }
}
