namespace Torvodex.onVision.InteropSpreadsheet
{
    /// <summary>
    /// Enum of the kinds of element that hold an action. Defined kinds use codes 0x443 to 0x447,
    /// and zero means undefined.
    /// </summary>
    public enum ActionHolder
    {
        ahButton = 0x444,
        ahCell = 0x443,
        ahListview = 0x445,
        ahReport = 0x446,
        ahScript = 0x447,
        ahUndefined = 0
    }
}
