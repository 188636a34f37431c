namespace Agora.Common.XLSharp {
    /// <summary>
    /// These are bit flags: IgnoreAll, 7, is IgnoreCells | IgnoreObjects | IgnoreFormatting.
    /// Default, 0, ignores nothing.
    /// </summary>
    public enum XLPopulateModes {
        Default = 0,
        IgnoreCells = 1,
        IgnoreObjects = 2,
        IgnoreFormatting = 4,
        IgnoreAll = 7,
        // Names the callers load with: everything, or the sheets and names without cells and drawings.
        All = Default,
        AllRecords = Default,
        MediumModeNoPopulate = IgnoreCells | IgnoreObjects
    }
}
