/*
 * Declares a COM dispatch interface for a collection of panes. It can fetch a pane by an optional
 * VARIANT key, add one, and delete one.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet;

[Guid("36EE7AC5-C6AF-4357-B17A-05141B84FBBD")]
[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
public interface IPanes
{
	[return: MarshalAs(UnmanagedType.Interface)]
	[DispId(4)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	Pane Item([Optional][MarshalAs(UnmanagedType.Struct)] object Item);

	[return: MarshalAs(UnmanagedType.Interface)]
	[DispId(5)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	Pane Add(bool Horizontal, int Position);

	/// <summary>
	/// Delete returns the server's bool as a plain value, and a false result raises nothing, so
	/// callers must test it. Add instead returns a Pane.
	/// </summary>
	[DispId(6)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	bool Delete(bool Horizontal, int Index);
}
