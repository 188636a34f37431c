/*
 * Holds a native engine callback pointer and maps the managed formula conversion direction onto
 * its unmanaged counterpart, one case for each direction.
 */
using System.Diagnostics;
using Torvodex.Reporting.ObjectModel.onVision.Engine;

unsafe partial class EngineCallback : Torvodex.Reporting.ObjectModel.onVision.Engine.IEngineCallback
{
    /// <summary>
    /// The native callback is stored exactly as given; nothing here checks it for null or releases
    /// it.
    /// </summary>
    IEngineCallback* m_pCallback;

    public EngineCallback(IEngineCallback* pCallback)
    {
        m_pCallback = pCallback;
    }

    /// <summary>
    /// Maps by name: CurrentToRc stays CurrentToRc and RcToCurrent stays RcToCurrent.
    /// </summary>
    ESpreadsheetFormulaConversion SpreadsheetFormulaConversionToUnmanaged(SpreadsheetFormulaConversion conversion)
    {
        switch (conversion)
        {
            case SpreadsheetFormulaConversion.CurrentToRc:
                return ESpreadsheetFormulaConversion.CurrentToRc;
            case SpreadsheetFormulaConversion.RcToCurrent:
                return ESpreadsheetFormulaConversion.RcToCurrent;
        }
        // Reached only by a value with no case above; release builds fall back to CurrentToRc.
        Debug.Assert(false);
        return ESpreadsheetFormulaConversion.CurrentToRc;
    }
}
