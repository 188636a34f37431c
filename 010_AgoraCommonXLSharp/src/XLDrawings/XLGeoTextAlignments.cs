/*
 * Seven alignment codes, Stretch 0 through WordJust 5, with Invalid 6 as the highest value.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLGeoTextAlignments {
        Stretch = 0,
        Center = 1,
        Left = 2,
        Right = 3,
        LetterJust = 4,
        WordJust = 5,
        Invalid = 6
    }
}
