namespace Torvodex.onVision.InteropSpreadsheet
{
    /// <summary>
    /// Enum of the triggers that start an action. Defined triggers fill every code from 0x407 to
    /// 0x410, and zero means undefined.
    /// </summary>
    public enum ActionMode
    {
        amButtonClick = 0x40F,
        amCellEdited = 0x40B,
        amDrag = 0x40C,
        amDrop = 0x40D,
        amHyperlink = 0x407,
        amHyperlinkRPopup = 0x409,
        amLPopup = 0x408,
        amOnReportLoaded = 0x40E,
        amRPopup = 0x40A,
        amSelChange = 0x410,
        amUndefined = 0
    }
}
