/*
 * Declares a one-member COM dispatch interface whose ShowLevels call passes a 16-bit Level to the
 * server through IDispatch with DispId 4.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet;

[ComImport]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
[Guid("207D51FA-D9C1-48BB-AEF8-961FB968D0FB")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
public interface IOutline
{
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(4)]
	void ShowLevels(short Level);
}
