namespace Torvodex.onVision.SpreadSheetDialogs
{
    /// <summary>
    /// How the context-object picker of a parameter lists the objects: the variables of the
    /// variable parameters (VarPara) or the dynamic lists of the global-list parameters (DynPara).
    /// </summary>
    public enum ContextStructureMode
    {
        VarPara,
        DynPara
    }

    /// <summary>The columns of the context-object picker's list.</summary>
    public enum LVColumns
    {
        Name,
        Value
    }
}
