/// <summary>
/// Keeps the native adapt-print callback pointer passed to its constructor.
/// </summary>
internal unsafe class AreaValidator
{
	private IAdaptPrintCallback* m_pAdaptCallback;

	public AreaValidator(IAdaptPrintCallback* pAdaptCallback)
	{
		m_pAdaptCallback = pAdaptCallback;
	}
}
