/*
 * Vertical alignments numbered 0 to 3; Top is the default value.
 */
namespace Agora.Common.XLSharp {
    public enum XLVerticalAlignments {
        Top = 0,
        Centre = 1,
        Bottom = 2,
        Justify = 3,
    }
}
