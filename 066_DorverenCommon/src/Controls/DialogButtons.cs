/*
 * Names the button sets a dialog can show; OK, not None, is the zero default.
 */
namespace Dorveren.Common.Controls
{
    public enum DialogButtons
    {
        OK,
        YesNo,
        OKCancel,
        YesNoCancel,
        SaveClose,
        SaveCancel,
        None
    }
}
