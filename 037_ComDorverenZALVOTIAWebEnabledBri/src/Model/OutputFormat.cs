using System;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Combinable like OutputContent, for example PDF | HTML is 3.
    /// </summary>
    [Flags]
    public enum OutputFormat
    {
        PDF = 1,
        HTML = 2,
        MS_Office = 4,
        // The ICE workbook itself, with its outputs in a zip.
        ICE = 8,
        NONE = 0
    }
}
