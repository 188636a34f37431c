/*
 * Declares the COM dispatch interface for one oval object, with calls to restack, copy, select and
 * save it as a picture, and to read its offset. The members flagged FHidden are hidden from
 * type-library browsers but can still be called.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet;

[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[Guid("121A7481-1744-4BDE-AEC0-56B6840901F5")]
[ComImport]
public interface IOval
{
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65558)]
	void BringToFront();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[DispId(65559)]
	void Copy();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65560)]
	void CopyPicture([Optional][MarshalAs(UnmanagedType.Struct)] object Appearance, [Optional][MarshalAs(UnmanagedType.Struct)] object Format);

	[DispId(65561)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void Select();

	/// <summary>
	/// FileName goes out as a BSTR and FileFormat as a bare int code. The bool that comes back is
	/// the server's own result.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65562)]
	bool SavePicture([MarshalAs(UnmanagedType.BStr)] string FileName, int FileFormat);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(65563)]
	void SendToBack();

	/// <summary>
	/// Both coordinates are passed by reference. C# requires the caller to initialize them, and the
	/// server's values are written back into them after the call.
	/// </summary>
	[DispId(65564)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	void GetObjectOffset(ref int pX, ref int pY);
}
