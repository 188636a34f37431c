/*
 * Horizontal alignments numbered 0 to 7; General, at 0, is the default value.
 */
namespace Agora.Common.XLSharp {
    public enum XLHorizontalAlignments {
        General = 0,
        Left = 1,
        Centre = 2,
        Right = 3,
        Fill = 4,
        Justify = 5,
        CenterAcrossSelection = 6,
        DistributedIndent = 7,
    }
}
