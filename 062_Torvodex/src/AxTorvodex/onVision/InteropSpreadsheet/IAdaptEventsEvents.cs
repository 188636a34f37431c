// Event data classes of the control's events, as the ActiveX wrapper generator makes them (one public
// field per event parameter); the type library's wrapper is not in this part.
namespace AxTorvodex.onVision.InteropSpreadsheet
{
	public class IAdaptEvents_StartRecalcEvent
	{
		public bool isRecalc;
		public IAdaptEvents_StartRecalcEvent(bool isRecalc) { this.isRecalc = isRecalc; }
	}

	public class IAdaptEvents_StatusChangeEvent
	{
		public string text;
		public int status;
		public IAdaptEvents_StatusChangeEvent(string text, int status) { this.text = text; this.status = status; }
	}

	public class IAdaptEvents_SuspendScriptingEvent
	{
		public bool suspend;
		public IAdaptEvents_SuspendScriptingEvent(bool suspend) { this.suspend = suspend; }
	}

	public class IAdaptEvents_WorksheetActivatedEvent
	{
		public short index;
		public IAdaptEvents_WorksheetActivatedEvent(short index) { this.index = index; }
	}

	public class IAdaptEvents_WorksheetDeactivatedEvent
	{
		public short index;
		public IAdaptEvents_WorksheetDeactivatedEvent(short index) { this.index = index; }
	}
}
