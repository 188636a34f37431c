
/*
 * Vertical text alignment choices for a text box.
 */
namespace Agora.Common.XLSharp.XLDrawings
{
    public enum XLTextboxVerticalAlignments
    {
        /// <summary>
        /// Starts at one, so the default zero matches no member.
        /// </summary>
        Top = 1,
        Center = 2,
        Bottom = 3,
        Justify = 4
    }
}
