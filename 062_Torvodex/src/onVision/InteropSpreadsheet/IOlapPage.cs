/*
 * Declares a late-bound COM dispatch interface for one page of a spreadsheet component. Its
 * members recalculate the page, address cells through Range, Rows and Columns, reach its
 * drawing-object collections, split its view into panes, and copy, move, select, delete or preview
 * it. The interface is marked IDispatch and ComImport, so each call is sent through
 * IDispatch::Invoke with the member's DispId. The Range, Pane and collection results are further
 * COM objects from the same server. Parameters marked Struct travel as VARIANTs, so an omitted
 * optional argument reaches the server as a missing value rather than as null.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet;

[TypeLibType(TypeLibTypeFlags.FDispatchable)]
[Guid("8B76B202-547B-4D35-9893-2F45E9AEF851")]
[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
public interface IOlapPage
{
	/// <summary>
	/// NeedsRecalc only reports a flag and changes nothing. Testing it before calling Recalc lets a
	/// caller skip a recalculation the server says is not needed.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65558)]
	bool NeedsRecalc();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65559)]
	bool Recalc(bool fJustActiveSheet);

	/// <summary>
	/// Both arguments are VARIANTs, so each can carry a string, a number or another object. The
	/// server, not this declaration, decides which combinations it accepts.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(131078)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Range Range([Optional][MarshalAs(UnmanagedType.Struct)] object Param1, [Optional][MarshalAs(UnmanagedType.Struct)] object Param2);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(131079)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Range Rows([Optional][MarshalAs(UnmanagedType.Struct)] object Index);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(131080)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Range Columns([Optional][MarshalAs(UnmanagedType.Struct)] object Index);

	/// <summary>
	/// Activate, Copy, Select and Move hand back the server's bool as a plain value. A false result
	/// raises nothing, so a caller that needs the action to happen must test it.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196633)]
	bool Activate();

	/// <summary>
	/// Arcs and the accessors shaped like it (DrawingObjects, IPolygons, GroupObjects, Lines,
	/// Ovals, Pictures, Rectangles, TextBoxes, Panes) take one optional Item VARIANT and return a
	/// typed collection interface.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196634)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Arcs Arcs([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196635)]
	void Delete();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196636)]
	[return: MarshalAs(UnmanagedType.Interface)]
	DrawingObjects DrawingObjects([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	/// <summary>
	/// The dispatch call is made by DispId, so the C# name IPolygons does not have to match the
	/// server's member name. Renaming the method is harmless, while changing its DispId calls a
	/// different member.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196637)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Polygons IPolygons([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196638)]
	[return: MarshalAs(UnmanagedType.Interface)]
	GroupObjects GroupObjects([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196639)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Lines Lines([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	/// <summary>
	/// OLEObjects, like ActiveXControls at the end, returns a plain IDispatch object rather than a
	/// typed interface. Its members can be reached only by late binding, for example through
	/// dynamic.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196640)]
	[return: MarshalAs(UnmanagedType.IDispatch)]
	object OLEObjects([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196641)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Ovals Ovals([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196642)]
	bool Copy([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196643)]
	[return: MarshalAs(UnmanagedType.Interface)]
	EditorPictures Pictures([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196644)]
	void PrintPreview();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196645)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Rectangles Rectangles([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196646)]
	bool Select([Optional][MarshalAs(UnmanagedType.Struct)] object Replace);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196647)]
	[return: MarshalAs(UnmanagedType.Interface)]
	TextBoxes TextBoxes([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196648)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Panes Panes([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196649)]
	bool Move([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	/// <summary>
	/// SplitRow, SplitVertical, SplitHorizontal and SplitColumn share one signature, an int
	/// Position and an optional Fix. Only their DispIds tell them apart, so swapping two DispIds
	/// still compiles but runs the other member.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196650)]
	void SplitRow(int Position, [Optional][MarshalAs(UnmanagedType.Struct)] object Fix);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196651)]
	void SplitVertical(int Position, [Optional][MarshalAs(UnmanagedType.Struct)] object Fix);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196652)]
	void SplitHorizontal(int Position, [Optional][MarshalAs(UnmanagedType.Struct)] object Fix);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196653)]
	void SplitColumn(int Position, [Optional][MarshalAs(UnmanagedType.Struct)] object Fix);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196654)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Pane Pane(int Horizontal, int Vertical);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196655)]
	[return: MarshalAs(UnmanagedType.Interface)]
	DialogDrawingObjects DialogDrawingObjects();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(196656)]
	[return: MarshalAs(UnmanagedType.IDispatch)]
	object ActiveXControls([Optional][MarshalAs(UnmanagedType.Struct)] object Item);
}
