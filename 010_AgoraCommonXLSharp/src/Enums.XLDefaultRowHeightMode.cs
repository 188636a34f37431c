/*
 * Default row height modes numbered 0 to 3; Unsynced is the default.
 */
namespace Agora.Common.XLSharp {
    public enum XLDefaultRowHeightMode {
        Unsynced = 0x0000,
        DyZero = 0x0001,
        ExAsc = 0x0002,
        ExDsc = 0x0003,
    }
}
