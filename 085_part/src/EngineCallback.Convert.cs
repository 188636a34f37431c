// The half of EngineCallback that hands the managed object model's conversions to the native engine.
using Torvodex.Reporting.ObjectModel.onVision.Engine;

unsafe partial class EngineCallback
{
    public string ConvertFormula(string formula, SpreadsheetFormulaConversion conversion)
    {
        return m_pCallback->ConvertFormula(formula, SpreadsheetFormulaConversionToUnmanaged(conversion));
    }

    public bool CheckObjectName(string newName, string oldName)
    {
        return m_pCallback->CheckObjectName(newName, oldName);
    }
}
