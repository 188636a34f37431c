/*
 * Fill patterns with 19 contiguous values, from None at 0x00 to Gray_6_25 at 0x12. Any integer in
 * that range casts to a named member, and None is the default.
 */
namespace Agora.Common.XLSharp {
    public enum XLPattern {
        None = 0x00,
        Solid = 0x01,
        Gray_50 = 0x02,
        Gray_75 = 0x03,
        Gray_25 = 0x04,
        HorizontalStripe = 0x05,
        VerticalStripe = 0x06,
        ReverseDiagonalStripe = 0x07,
        DiagonalStripe = 0x08,
        DiagonalCrossHatch = 0x09,
        ThickDiagonalCrossHatch = 0x0A,
        ThinHorizontalStripe = 0x0B,
        ThinVerticalStripe = 0x0C,
        ThinReverseDiagonalStripe = 0x0D,
        ThinDiagonalStripe = 0x0E,
        ThinHorizontalCrossHatch = 0x0F,
        ThinDiagonalCrossHatch = 0x10,
        Gray_12_5 = 0x11,
        Gray_6_25 = 0x12,
    }
}
