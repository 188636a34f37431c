/// <summary>
/// Holds the native KPI dialog callback pointer in a public field.
/// </summary>
internal unsafe class CKPIFormulaDataTabControlEventHandler
{
	public IKpiDialogCallback* m_pCallback;

	public CKPIFormulaDataTabControlEventHandler(IKpiDialogCallback* pCallback)
	{
		m_pCallback = pCallback;
	}
}
