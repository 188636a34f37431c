namespace Torvodex.onVision.InteropSpreadsheet
{
    /// <summary>
    /// Enum of action kinds. Codes 0x3F3 to 0x3F6 are defined, and zero means undefined.
    /// </summary>
    public enum ActionType
    {
        atJump = 0x3F3,
        atRecalcReport = 0x3F5,
        atSelectElement = 0x3F6,
        atSetParameters = 0x3F4,
        atUndefined = 0
    }
}
