/*
 * Provides a dispatch-only collection of DrawObject items, shaped like IChartObjects, for adding,
 * indexing, naming, grouping, copying and deleting drawing objects. Each call is resolved through
 * IDispatch by DispId, so the numbers must match the server while member order is free.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, Guid("F30AD27E-3257-4ADF-A2AE-998272DACEB8"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDrawObjects
    {
        /// <summary>
        /// Position and size travel as 32-bit ints, and the created item returns as a COM interface
        /// wrapped as DrawObject.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10013)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DrawObject Add(int Left, int Top, int Width, int Height);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10014)]
        void BringToFront();
        [TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10015)]
        void Cut();
        [DispId(0x10016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
        [TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10017)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DrawObject Duplicate();
        /// <summary>
        /// Group returns a GroupObject interface rather than a DrawObject.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        GroupObject Group();
        /// <summary>
        /// Index is passed as a plain int, with no check on this side.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10019)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DrawObject Item(int Index);
        [TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001a)]
        void Select();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001b)]
        void SendToBack();
        /// <summary>
        /// Both VARIANT arguments are Optional, so C# callers may omit either one.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001c)]
        void CopyPicture([MarshalAs(UnmanagedType.Struct), Optional] object Appearance, [Optional, MarshalAs(UnmanagedType.Struct)] object Format);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001d)]
        void Copy();
        /// <summary>
        /// The name is marshalled as a BSTR, and the matching item comes back as a DrawObject
        /// interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001e)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DrawObject NamedItem([MarshalAs(UnmanagedType.BStr)] string ItemName);
    }
}
