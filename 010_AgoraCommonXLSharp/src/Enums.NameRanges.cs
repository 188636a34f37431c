/*
 * Named-range kinds, each with a fixed, non-sequential numeric value.
 */
namespace Agora.Common.XLSharp {
    public enum NamedRangeTypes {
        CellReference = 0x3A,
        AreaReference = 0x3B,
        SubExpression = 0x29,
        Union = 0x10
    }
}
