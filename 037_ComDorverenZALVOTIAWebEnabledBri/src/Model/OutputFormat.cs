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
        NONE = 0
    }
}
