/*
 * Declares the dispatch-only event interface that the spreadsheet control calls to notify a host
 * of input, editing, recalculation, drawing-object, dialog, export and scripting activity. A
 * managed sink implementing this interface is matched to the control's connection point by the
 * GUID below. After that, every notification arrives through IDispatch::Invoke, keyed by DispId
 * with arguments passed by position. Parameters declared `ref` let a handler write a value back to
 * the control: a veto flag, a replacement key code, a replacement cell value or an engine id.
 * By-value parameters only inform.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet
{
	/// <summary>
	/// The Guid must equal the source interface ID the control advertises, because the sink is
	/// found by this ID. InterfaceIsIDispatch means there is no vtable binding, so method names
	/// play no part in routing calls.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[Guid("81A8B1F6-3D89-4579-A31A-4D3FB7447C22")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IAdaptEvents
	{
		/// <summary>
		/// DispIds -600 to -609 are the reserved OLE stock-event identifiers. PreserveSig and
		/// InternalCall on every member mark these as bodiless COM declarations. FHidden only hides
		/// an entry from type-library browsers and does not change dispatch.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(-600)]
		void Click();

		[DispId(-601)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void DblClick();

		/// <summary>
		/// KeyCode is passed by reference, so whatever value the handler leaves in it is returned
		/// to the control. Shift arrives as the ModifierKey enum here, unlike the mouse events
		/// below.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(-602)]
		void KeyDown(ref short KeyCode, ModifierKey Shift);

		[DispId(-604)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void KeyUp(ref short KeyCode, ModifierKey Shift);

		/// <summary>
		/// ComAliasName only names the type-library type; X and Y still marshal as plain 32-bit
		/// pixel ints. Button and Shift are raw shorts rather than enums.
		/// </summary>
		[DispId(-605)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void MouseDown(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int X, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int Y);

		[DispId(-606)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void MouseMove(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int X, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int Y);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(-607)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void MouseUp(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int X, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int Y);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(-609)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void ReadyStateChange(int state);

		/// <summary>
		/// DispIds 1 to 47 are the control's own numbering. Renaming a method is harmless, but
		/// changing a DispId, a parameter type or the parameter order makes Invoke deliver the
		/// wrong arguments or fail coercion.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		void CancelEdit();

		[DispId(2)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void StartEdit();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EndEdit();

		[DispId(4)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void SelectionChange();

		[DispId(5)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void StartRecalc(bool IsRecalc);

		[DispId(6)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EndRecalc(bool IsRecalc);

		/// <summary>
		/// Allow is a by-reference flag, so the value the handler leaves in it is what the control
		/// reads back after the call.
		/// </summary>
		[DispId(7)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void Delete(ref bool Allow);

		/// <summary>
		/// Row comes before Column here. Contents is a VARIANT by reference, so the handler may
		/// replace it with a value of any type before it is passed back.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(8)]
		void PreCellChangeFromEdit(int Row, int Column, [MarshalAs(UnmanagedType.Struct)] ref object Contents);

		/// <summary>
		/// This takes the same Row and Column order, but Contents is a BSTR passed by value, so
		/// changes made here are not returned.
		/// </summary>
		[DispId(9)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void PostCellChangeFromEdit(int Row, int Column, [MarshalAs(UnmanagedType.BStr)] string Contents);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(10)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void WorksheetActivated(short Index);

		[DispId(11)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void WorksheetDeactivated(short Index);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(12)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void StatusChange([MarshalAs(UnmanagedType.BStr)] string Text, int Status);

		/// <summary>
		/// This and the other Object* events share one pair of arguments: the WorksheetObject kind
		/// and the DrawObject as an interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(13)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void ObjectDelete(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(14)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void ObjectCreate(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

		/// <summary>
		/// The meaning of EventID and the shape of the Arguments VARIANT are not defined in this
		/// interface. Arguments is by value, so nothing flows back.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(15)]
		void ObjectEvent(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject, int EventID, [MarshalAs(UnmanagedType.Struct)] object Arguments);

		[DispId(16)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void ObjectCopy(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(17)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void ObjectLoad(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(18)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void ObjectPropertyChanged(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

		[DispId(19)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void StartPreview();

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(20)]
		void EndPreview();

		[DispId(21)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void RecalcObjects();

		/// <summary>
		/// Like Delete, Allow is a writable flag that is returned to the control.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(22)]
		void ChangeReport([MarshalAs(UnmanagedType.BStr)] string strReport, ref bool Allow);

		[DispId(23)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void OnCalcError();

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(24)]
		void OnChangeObjectName([MarshalAs(UnmanagedType.BStr)] string NewName, [MarshalAs(UnmanagedType.BStr)] string OldName);

		[DispId(25)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void ObjectUndelete(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(26)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void ObjectPasted(WorksheetObject ObjectType, [MarshalAs(UnmanagedType.Interface)] DrawObject BObject);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(27)]
		void StartDrillDown();

		[DispId(28)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void EndDrillDown();

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(29)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void PrePageSetup(ref bool Allow);

		/// <summary>
		/// Column comes first here, the reverse of PreCellChangeFromEdit. Binding is positional, so
		/// swapping these parameter names silently swaps the values a handler sees.
		/// </summary>
		[DispId(30)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void GridClick(int Column, int Row);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(31)]
		void ListObjectSelect([MarshalAs(UnmanagedType.BStr)] string sObjectId);

		/// <summary>
		/// Although the name suggests a pointer, the argument is passed by value, so the handler
		/// cannot return anything through it.
		/// </summary>
		[DispId(32)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void ListObjectDeSelect(int pbDeselectObject);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(33)]
		void ActionExecuting([MarshalAs(UnmanagedType.Interface)] Action CurrentAction, int Column, int Row);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(34)]
		void OnScroll(int Row, int Col);

		[DispId(35)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void OnPickListSelectionChange([MarshalAs(UnmanagedType.Interface)] DrawObject Object, [MarshalAs(UnmanagedType.Struct)] object Elements);

		[DispId(36)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void ActionExecuted([MarshalAs(UnmanagedType.Interface)] Action CurrentAction);

		/// <summary>
		/// newValues is a by-reference VARIANT that the handler can replace. PostWriteBack below
		/// receives its Values by value only.
		/// </summary>
		[DispId(37)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void PreWriteBack([MarshalAs(UnmanagedType.Struct)] ref object newValues);

		[DispId(38)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void PostWriteBack([MarshalAs(UnmanagedType.Struct)] object Values);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(39)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void GetHtmlExport([MarshalAs(UnmanagedType.Struct)] ref object Html);

		[DispId(40)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void BeforePrint([MarshalAs(UnmanagedType.Struct)] ref object Selections);

		/// <summary>
		/// dialogOk is writable here and read-only in CloseDialog.
		/// </summary>
		[DispId(41)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void OpenDialog(int settings, ref bool dialogOk);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(42)]
		void CloseDialog(bool dialogOk);

		/// <summary>
		/// plEngineId is passed by reference, so the handler can supply an engine id back to the
		/// control.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(43)]
		void PrepareOpenDialog(int pActionParameters, ref int plEngineId);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(44)]
		void ModfiedChanged(bool new_state);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(45)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void GetPdfExport([MarshalAs(UnmanagedType.BStr)] string FileName);

		[DispId(46)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void JumpExecuting([MarshalAs(UnmanagedType.Interface)] Action CurrentAction);

		/// <summary>
		/// Suspend is passed by reference and returned to the control after the handler runs.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(47)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void SuspendScripting(ref bool Suspend);
	}
}
