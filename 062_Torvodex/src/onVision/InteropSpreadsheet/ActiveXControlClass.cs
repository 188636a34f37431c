/*
 * COM class wrapper for one embedded control, exposing z-order, clipboard, selection, offset and
 * picture-export calls. Every member is extern with InternalCall, so no managed body runs and each
 * call goes straight to the COM object. Several members carry FHidden, which keeps them out of
 * type-library browsers while still leaving them callable.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System;
    using System.CodeDom.Compiler;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("F44104B3-646B-463D-98C9-9C32C6BB2C65"), TypeLibType((short) 2), ClassInterface((short) 0)]
    public class ActiveXControlClass : IActiveXControl, ActiveXControl
    {
        /// <summary>
        /// FHidden only hides this member from type-library listings and does not block calls.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10016), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void BringToFront();
        [DispId(0x10017), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Copy();
        /// <summary>
        /// Both arguments are optional VARIANTs, so a caller may omit either one and the interop
        /// layer passes a missing value in its place.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10018)]
        public virtual extern void CopyPicture([Optional, MarshalAs(UnmanagedType.Struct)] object Appearance, [Optional, MarshalAs(UnmanagedType.Struct)] object Format);
        /// <summary>
        /// The COM call writes the offset into the two ref integers, so callers read the result
        /// from pX and pY rather than from a return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001C), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void GetObjectOffset(ref int pX, ref int pY);
        [DispId(0x10019), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void Select();
        /// <summary>
        /// FileName is marshalled as a BSTR and FileFormat as a plain integer, and the bool result
        /// comes straight back from the COM call.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SavePicture([MarshalAs(UnmanagedType.BStr)] string FileName, int FileFormat);
        [DispId(0x1001B), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SendToBack();
    }
}
