/*
 * Frozen pane positions; LowerRight is 0, so it is the default.
 */
namespace Agora.Common.XLSharp {
    public enum XLActiveFrozenPane {
        LowerRight,
        UpperRight,
        LowerLeft,
        UpperLeft,
    }
}
