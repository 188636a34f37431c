/*
 * Declares a dispatch-only COM interface. The runtime routes each call through IDispatch by the
 * DispId on the member, so the ids are what the COM object sees; member names and declaration
 * order carry no meaning to it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet
{
    /// <summary>
    /// The Guid identifies the interface to COM. FHidden only hides it from type-library browsers
    /// and has no effect on calls.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("18B9E2AA-73B8-4F71-B760-15C94E5A1A87")]
    public interface IArc
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10019), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void Select();
        [DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void CopyPicture([MarshalAs(UnmanagedType.Struct), Optional] object Appearance, [MarshalAs(UnmanagedType.Struct), Optional] object Format);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10017), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void Copy();
        /// <summary>
        /// Both ints are passed by reference, so C# requires them to be assigned before the call.
        /// The values the COM object writes are then read back from the same variables.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetObjectOffset(ref int pX, ref int pY);
        [DispId(0x10016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void BringToFront();
        [DispId(0x1001b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SendToBack();
        [DispId(0x1001a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SavePicture([MarshalAs(UnmanagedType.BStr)] string FileName, int FileFormat);
    }
}
