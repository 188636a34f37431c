/*
 * Eleven dash patterns: Solid 0, then four System patterns from 1 to 4, then six Gel patterns from
 * 5 to 10.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLLineDashing {
        Solid = 0,
        DashSystem = 1,
        DotSystem = 2,
        DashDotSystem = 3,
        DashDotDotSystem = 4,
        DotGel = 5,
        DashGel = 6,
        LongDashGel = 7,
        DashDotGel = 8,
        LongDashDotGel = 9,
        LongDashDotDotGel = 10
    }
}
