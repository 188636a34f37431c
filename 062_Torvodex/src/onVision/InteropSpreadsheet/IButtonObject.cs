/*
 * Declares a dispatch-only COM interface for one button object, bound by DispId at run time. Its
 * first seven members use ids 0x20016 to 0x2001c, the same as the matching members of
 * IChartObject. IArc puts the same member names at 0x10016 to 0x1001c.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet {
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("34FE2BDE-5765-4410-91D2-C81DB1C28EC1"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface IButtonObject {
        [DispId(0x20016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void BringToFront();
        [DispId(0x20017), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Copy();
        [DispId(0x20018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void CopyPicture([MarshalAs(UnmanagedType.Struct), Optional] object Appearance, [MarshalAs(UnmanagedType.Struct), Optional] object Format);
        [DispId(0x20019), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Select();
        /// <summary>
        /// The file name goes out as a BSTR and the bool result is returned directly. Which
        /// FileFormat values are accepted is decided by the COM object.
        /// </summary>
        [DispId(0x2001a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SavePicture([MarshalAs(UnmanagedType.BStr)] string FileName, int FileFormat);
        [DispId(0x2001b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SendToBack();
        [DispId(0x2001c), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetObjectOffset(ref int pX, ref int pY);
        /// <summary>
        /// FHidden hides this member from type-library browsers, but it can still be called through
        /// DispId 4. The result arrives as a BSTR converted to a string.
        /// </summary>
        [DispId(4), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetPickListDefinition();
    }
}
