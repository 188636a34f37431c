/*
 * Declares a late-bound dispatch interface for a single drawing object, covering z-order,
 * selection, copying, saving as a picture and reading its offset. Each call goes through IDispatch
 * by DispId.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    /// <summary>
    /// These DispIds belong to this interface alone, so reusing numbers also found in IDrawObjects,
    /// where 0x10016 is Delete, causes no clash.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("919C6DB1-2FC4-4983-B1BF-0E96F21BDDF8")]
    public interface IDrawObject
    {
        [DispId(0x10016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void BringToFront();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10017), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void Copy();
        [DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void CopyPicture([MarshalAs(UnmanagedType.Struct), Optional] object Appearance, [MarshalAs(UnmanagedType.Struct), Optional] object Format);
        [DispId(0x10019), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void Select();
        /// <summary>
        /// FileName goes as a BSTR and FileFormat as a plain int, and the bool result comes
        /// straight from the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001a)]
        bool SavePicture([MarshalAs(UnmanagedType.BStr)] string FileName, int FileFormat);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001b)]
        void SendToBack();
        /// <summary>
        /// Both arguments are by ref, so the caller's pX and pY are sent in and can be overwritten
        /// with values from the server.
        /// </summary>
        [DispId(0x1001c), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetObjectOffset(ref int pX, ref int pY);
    }
}
