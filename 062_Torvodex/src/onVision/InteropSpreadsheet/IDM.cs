namespace Torvodex.onVision.InteropSpreadsheet
{
    /// <summary>Command ids the spreadsheet control's HandleCommand takes.</summary>
    public enum IDM
    {
        IDM_COPYSTYLES = 1,
        IDM_FORMULAWIZARD = 2,
        IDM_SPLASHER = 3,
        IDM_CUT = 4,
        IDM_COPY = 5,
        IDM_PASTE = 6,
        IDM_PASTESPECIAL = 7,
        IDM_UNDO = 8,
        IDM_REDO = 9,
        IDM_FIND = 10,
        IDM_REPLACE = 11,
        IDM_GOTO = 12,
        IDM_PRINT = 13
    }
}
