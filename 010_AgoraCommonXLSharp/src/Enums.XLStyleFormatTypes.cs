/*
 * Format record kinds: Cell is 0 and Style is 1.
 */
namespace Agora.Common.XLSharp {
    public enum XLStyleFormatTypes {
        Cell = 0x0,
        Style = 0x1
    }
}
