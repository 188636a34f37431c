/*
 * Border presets for a selection, ranging from None through single sides to full boxes and
 * outlines.
 */
namespace Agora.Athena.Formatting
{
    public enum SelectBorderTypes
    {
        None,
        Left,
        Bottom,
        Right,
        DoubleBottom,
        ThickBottom,
        TopBottom,
        TopDoubleBottom,
        TopThickBottom,
        All,
        Outline,
        ThickBox,
    }
}
