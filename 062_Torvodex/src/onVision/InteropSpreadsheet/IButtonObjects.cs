/*
 * Declares a dispatch-only COM collection interface with the same DispId layout as IArcs, from
 * 0x10013 for Add to 0x1001e for NamedItem. It also adds AddControl at DispId 1. Item, NamedItem,
 * Add and Duplicate return ButtonObject pointers, and Group returns a GroupObject. Apart from the
 * element type and AddControl, the two interfaces match member for member.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet {
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), ComImport, Guid("F06925C3-F311-4F33-9E08-ACBAE6E1D138")]
    public interface IButtonObjects {
        [DispId(0x1001e), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ButtonObject NamedItem([MarshalAs(UnmanagedType.BStr)] string ItemName);
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10017), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        ButtonObject Duplicate();
        [TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001a)]
        void Select();
        /// <summary>
        /// Add is marked FHidden, which only hides it from browsers. Unlike AddControl, it still
        /// returns a typed ButtonObject.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x10013), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ButtonObject Add(int Left, int Top, int Width, int Height);
        [DispId(0x10015), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Cut();
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SendToBack();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10014), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void BringToFront();
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        GroupObject Group();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001c)]
        void CopyPicture([MarshalAs(UnmanagedType.Struct), Optional] object Appearance, [MarshalAs(UnmanagedType.Struct), Optional] object Format);
        /// <summary>
        /// AddControl returns a plain IDispatch object rather than a typed interface, so callers
        /// must cast it or use dynamic to reach its members.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddControl(int Left, int Top, int Width, int Height);
        /// <summary>
        /// Copy is hidden like Cut, Select and Duplicate; the flag affects browsing only, not
        /// calls.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001d)]
        void Copy();
        /// <summary>
        /// Item takes only an int index; lookup by name goes through NamedItem at DispId 0x1001e.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10019)]
        ButtonObject Item(int Index);
        [DispId(0x10016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
    }
}
