internal unsafe partial class SpreadsheetCallback : Torvodex.onVision.Application.ISpreadsheetCallback
{
	private Torvodex.onVision.Application.OVSession m_pSession;
	private ISpreadsheetCallback* m_pCallback;
	/// <summary>
	/// Native events object; Events() returns it cast to ISpreadsheetEvents*, and
	/// RegisterEventsCallback forwards through its managed m_pEvents member.
	/// </summary>
	private SpreadsheetEventsCallback* m_pEvents;
	private IReportStateBase* m_pReportState;

	public ISpreadsheetEvents* Events()
	{
		return (ISpreadsheetEvents*)m_pEvents;
	}

	/// <summary>
	/// Registration is delegated entirely to the native events object, so m_pEvents must be set
	/// before this is called.
	/// </summary>
	public virtual void RegisterEventsCallback(Torvodex.onVision.Application.ISpreadsheetEventsCallback callback)
	{
		m_pEvents->m_pEvents.RegisterEventsCallback(callback);
	}

	/// <summary>
	/// Maps each native variable-object kind to the matching Forms enum; any value outside the five
	/// listed becomes Unknown rather than throwing.
	/// </summary>
	private Torvodex.onVision.Forms.SpreadsheetVariableObjectType ConvertSpreadsheetVarType(CSpreadsheetVariableObject.ESpreadsheetVariableObjectType type)
	{
		switch (type)
		{
			case CSpreadsheetVariableObject.ESpreadsheetVariableObjectType.E_SHEET:
				return Torvodex.onVision.Forms.SpreadsheetVariableObjectType.Sheet;
			case CSpreadsheetVariableObject.ESpreadsheetVariableObjectType.E_ROW:
				return Torvodex.onVision.Forms.SpreadsheetVariableObjectType.Row;
			case CSpreadsheetVariableObject.ESpreadsheetVariableObjectType.E_COLUMN:
				return Torvodex.onVision.Forms.SpreadsheetVariableObjectType.Column;
			case CSpreadsheetVariableObject.ESpreadsheetVariableObjectType.E_CELL:
				return Torvodex.onVision.Forms.SpreadsheetVariableObjectType.Cell;
			case CSpreadsheetVariableObject.ESpreadsheetVariableObjectType.E_RANGE:
				return Torvodex.onVision.Forms.SpreadsheetVariableObjectType.Range;
			default:
				return Torvodex.onVision.Forms.SpreadsheetVariableObjectType.Unknown;
		}
	}
}
