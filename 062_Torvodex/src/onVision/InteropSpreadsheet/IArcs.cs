/*
 * Declares a dispatch-only COM collection interface. Add, Item, NamedItem and Duplicate hand back
 * Arc interface pointers, Group hands back a GroupObject, and the other members take no element
 * argument. Calls are bound at run time by DispId, so each id must match the one the COM object
 * exposes.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet {
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), Guid("E25781D9-1498-450F-8275-FE715ADDB10A"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IArcs {
        /// <summary>
        /// DispIds belong to a single interface. 0x10019 is Item here, while on IArc the same
        /// number is Select.
        /// </summary>
        [DispId(0x10019), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Arc Item(int Index);
        /// <summary>
        /// The name is sent as a BSTR, and the result comes back as an interface pointer wrapped
        /// for managed use.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001e)]
        Arc NamedItem([MarshalAs(UnmanagedType.BStr)] string ItemName);
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Copy();
        /// <summary>
        /// Both parameters are marshalled as optional VARIANTs, so a caller can leave either out.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001c)]
        void CopyPicture([MarshalAs(UnmanagedType.Struct), Optional] object Appearance, [MarshalAs(UnmanagedType.Struct), Optional] object Format);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10016)]
        void Delete();
        [TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10017)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Arc Duplicate();
        [DispId(0x10014), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void BringToFront();
        /// <summary>
        /// The four ints are passed by value and are not range-checked before the call, which
        /// returns the resulting Arc.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10013)]
        Arc Add(int Left, int Top, int Width, int Height);
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Select();
        [DispId(0x10015), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void Cut();
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        GroupObject Group();
        [DispId(0x1001b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SendToBack();
    }
}
