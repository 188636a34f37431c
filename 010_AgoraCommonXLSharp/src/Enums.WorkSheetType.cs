/*
 * Sheet kinds; the values are not sequential and are listed out of numeric order.
 */
namespace Agora.Common.XLSharp {
    public enum WorksheetType {
        Worksheet = 0x0000,
        Chart = 0x0002,
        MacroSheet = 0x0001,
        VisualBasicModule = 0x0006
    }
}
