/*
 * Declares the COM dispatch interface for a collection of ovals. It creates an oval from four
 * placement numbers, fetches one by position or by name, and runs restack, cut, copy, delete,
 * group and select calls on the collection object itself. Add, Item, NamedItem and Duplicate all
 * return the Oval type, so any of their results can be used the same way. Group instead returns a
 * GroupObject.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet;

[ComImport]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
[Guid("6524ADF3-CE19-477D-B4B6-43036F987400")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
public interface IOvals
{
	/// <summary>
	/// The four placement values are all plain ints taken in the order Left, Top, Width, Height.
	/// Passing them in another order still compiles, because all four share one type.
	/// </summary>
	[DispId(65555)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Oval Add(int Left, int Top, int Width, int Height);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65556)]
	void BringToFront();

	[DispId(65557)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	void Cut();

	[DispId(65558)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void Delete();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65559)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[return: MarshalAs(UnmanagedType.Interface)]
	Oval Duplicate();

	[DispId(65560)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[return: MarshalAs(UnmanagedType.Interface)]
	GroupObject Group();

	/// <summary>
	/// Item finds an oval by int Index, while NamedItem finds one by a BSTR name. The range and
	/// base of Index are set by the server, not by this declaration.
	/// </summary>
	[return: MarshalAs(UnmanagedType.Interface)]
	[DispId(65561)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	Oval Item(int Index);

	[DispId(65562)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	void Select();

	[DispId(65563)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void SendToBack();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65564)]
	void CopyPicture([Optional][MarshalAs(UnmanagedType.Struct)] object Appearance, [Optional][MarshalAs(UnmanagedType.Struct)] object Format);

	[DispId(65565)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void Copy();

	[DispId(65566)]
	[return: MarshalAs(UnmanagedType.Interface)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	Oval NamedItem([MarshalAs(UnmanagedType.BStr)] string ItemName);
}
