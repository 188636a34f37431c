/*
 * Text orientations; Vertical and Stack share 0xFF, so they compare equal.
 */
namespace Agora.Common.XLSharp {
    public enum XLOrientation {
        Horizontal = 0x00,
        Vertical = 0xFF,
        Plus_90 = 90,
        Minus_90 = 180,
        Plus_45 = 45,
        Minus_45 = 135,

        Stack = 0xFF, // Shortcut for vertical
    }
}
