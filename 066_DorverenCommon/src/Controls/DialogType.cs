/*
 * Names dialog kinds, mixing button sets with message kinds; Ok, value zero, is the default.
 */
namespace Dorveren.Common.Controls
{
    public enum DialogType
    {
        Ok,
        YesNo,
        OkCancel,
        YesNoCancel,
        CloseSave,
        Error,
        Info,
        Confirm,
        Alert
    }
}
