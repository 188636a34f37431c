/*
 * Declares a late-bound COM dispatch interface over a collection of ChartObject items that can be
 * added, fetched by index or name, copied, grouped, reordered and deleted. Because of
 * InterfaceIsIDispatch, every call goes through IDispatch by its DispId rather than a vtable slot,
 * so member order here does not matter but each DispId must match the COM server. The methods have
 * no managed body; the runtime forwards each call to the wrapped COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    /// <summary>
    /// The Guid is the identity the runtime uses when it asks the COM object for this interface,
    /// and FHidden hides the interface in type-library browsers.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("331B36CB-2F99-4436-AF50-0DC16974E688")]
    public interface IChartObjects
    {
        /// <summary>
        /// Position and size travel as plain 32-bit ints, and the new item comes back as a COM
        /// interface pointer wrapped as ChartObject.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x10013)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ChartObject Add(int Left, int Top, int Width, int Height);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x10014)]
        void BringToFront();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10015), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void Cut();
        [DispId(0x10016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
        [DispId(0x10017), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ChartObject Duplicate();
        [DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.Interface)]
        GroupObject Group();
        [DispId(0x10019), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ChartObject Item(int Index);
        [DispId(0x1001a), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Select();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001b)]
        void SendToBack();
        /// <summary>
        /// Appearance and Format are marshalled as VARIANTs and marked Optional, so C# callers may
        /// leave out either one.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001c)]
        void CopyPicture([MarshalAs(UnmanagedType.Struct), Optional] object Appearance, [Optional, MarshalAs(UnmanagedType.Struct)] object Format);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001d), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void Copy();
        /// <summary>
        /// The name is marshalled as a BSTR, and the matching item returns as a ChartObject
        /// interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001e)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ChartObject NamedItem([MarshalAs(UnmanagedType.BStr)] string ItemName);
    }
}
