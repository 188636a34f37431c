/*
 * Defines .NET delegate types that copy, parameter for parameter, the signatures of IAdaptEvents
 * methods, each named after the event it carries. They allow those notifications to be exposed as
 * ordinary .NET events. Each parameter list, including `ref` modifiers and marshaling attributes,
 * must stay identical to its interface method so that a sink can forward the call's arguments
 * unchanged.
 */
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet
{
	/// <summary>
	/// ComVisible(false) keeps these managed-only types out of any COM export of the assembly.
	/// </summary>
	[ComVisible(false)]
	public delegate void IAdaptEvents_ClickEventHandler();

	[ComVisible(false)]
	public delegate void IAdaptEvents_DblClickEventHandler();

	/// <summary>
	/// With a multicast handler, the same KeyCode variable is passed to each subscriber in order.
	/// Later subscribers therefore see earlier changes, and the last write is what returns.
	/// </summary>
	[ComVisible(false)]
	public delegate void IAdaptEvents_KeyDownEventHandler(ref short KeyCode, ModifierKey Shift);

	[ComVisible(false)]
	public delegate void IAdaptEvents_KeyUpEventHandler(ref short KeyCode, ModifierKey Shift);

	[ComVisible(false)]
	public delegate void IAdaptEvents_MouseDownEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int X, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int Y);

	[ComVisible(false)]
	public delegate void IAdaptEvents_MouseMoveEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int X, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int Y);

	[ComVisible(false)]
	public delegate void IAdaptEvents_MouseUpEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int X, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int Y);

	[ComVisible(false)]
	public delegate void IAdaptEvents_CancelEditEventHandler();

	[ComVisible(false)]
	public delegate void IAdaptEvents_EndEditEventHandler();

	[ComVisible(false)]
	public delegate void IAdaptEvents_EndRecalcEventHandler(bool IsRecalc);

	/// <summary>
	/// Subscribers run in order on one Allow variable. For example, if the first sets it false and
	/// the second sets it true, true is returned to the control.
	/// </summary>
	[ComVisible(false)]
	public delegate void IAdaptEvents_DeleteEventHandler(ref bool Allow);

	[ComVisible(false)]
	public delegate void IAdaptEvents_ObjectDeleteEventHandler(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

	[ComVisible(false)]
	public delegate void IAdaptEvents_ObjectCreateEventHandler(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

	[ComVisible(false)]
	public delegate void IAdaptEvents_ObjectCopyEventHandler(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

	[ComVisible(false)]
	public delegate void IAdaptEvents_EndPreviewEventHandler();

	[ComVisible(false)]
	public delegate void IAdaptEvents_ChangeReportEventHandler([MarshalAs(UnmanagedType.BStr)] string strReport, ref bool Allow);

	[ComVisible(false)]
	public delegate void IAdaptEvents_EndDrillDownEventHandler();

	[ComVisible(false)]
	public delegate void IAdaptEvents_GridClickEventHandler(int Column, int Row);

	[ComVisible(false)]
	public delegate void IAdaptEvents_ListObjectSelectEventHandler([MarshalAs(UnmanagedType.BStr)] string sObjectId);

	[ComVisible(false)]
	public delegate void IAdaptEvents_ListObjectDeSelectEventHandler(int pbDeselectObject);

	/// <summary>
	/// The order is Action, then Column, then Row, matching ActionExecuting in the interface.
	/// </summary>
	[ComVisible(false)]
	public delegate void IAdaptEvents_ActionExecutingEventHandler([MarshalAs(UnmanagedType.Interface)] Action CurrentAction, int Column, int Row);

	[ComVisible(false)]
	public delegate void IAdaptEvents_ActionExecutedEventHandler([MarshalAs(UnmanagedType.Interface)] Action CurrentAction);

	/// <summary>
	/// The by-reference VARIANT lets a handler supply the HTML value that is returned to the
	/// control.
	/// </summary>
	[ComVisible(false)]
	public delegate void IAdaptEvents_GetHtmlExportEventHandler([MarshalAs(UnmanagedType.Struct)] ref object Html);

	[ComVisible(false)]
	public delegate void IAdaptEvents_BeforePrintEventHandler([MarshalAs(UnmanagedType.Struct)] ref object Selections);

	[ComVisible(false)]
	public delegate void IAdaptEvents_OpenDialogEventHandler(int settings, ref bool dialogOk);

	[ComVisible(false)]
	public delegate void IAdaptEvents_CloseDialogEventHandler(bool dialogOk);

	/// <summary>
	/// The name keeps the interface's spelling, so this delegate pairs with ModfiedChanged.
	/// </summary>
	[ComVisible(false)]
	public delegate void IAdaptEvents_ModfiedChangedEventHandler(bool new_state);

	[ComVisible(false)]
	public delegate void IAdaptEvents_GetPdfExportEventHandler([MarshalAs(UnmanagedType.BStr)] string FileName);

	[ComVisible(false)]
	public delegate void IAdaptEvents_JumpExecutingEventHandler([MarshalAs(UnmanagedType.Interface)] Action CurrentAction);
}
