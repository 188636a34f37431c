/*
 * Declares a COM dispatch interface for one view pane, with calls to activate it, grow it right or
 * down, and resize it. Each call goes through IDispatch by its DispId.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet;

[Guid("1F2AA3AE-CEF6-4292-B122-A4B96626F8F8")]
[ComImport]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
public interface IPane
{
	[DispId(8)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void Activate();

	[DispId(9)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void GrowRight();

	[DispId(10)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void GrowDown();

	/// <summary>
	/// Columns comes first and Rows second, and both are ints, so a swapped pair still compiles.
	/// </summary>
	[DispId(11)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void Resize(int Columns, int Rows);
}
