/*
 * COM class wrapper for a collection of embedded controls, letting callers create, find and act on
 * them as a group. Add and AddControl create a control from a left, top, width and height. Item
 * and NamedItem fetch one control by index or by name. The other members apply z-order, clipboard,
 * selection, grouping and deletion to the collection. Each member is extern with InternalCall, so
 * calls are forwarded to the COM object, and many are marked FHidden.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System;
    using System.CodeDom.Compiler;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType((short) 2), Guid("F4A5A911-6FB3-4ACF-B2FB-47FB0AC3B7A1"), ClassInterface((short) 0)]
    public class ActiveXControlsClass : IActiveXControls, ActiveXControls
    {
        /// <summary>
        /// This hidden creation call takes position and size as four integers and returns the new
        /// control as a typed interface.
        /// </summary>
        [DispId(0x10013), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ActiveXControl Add(int Left, int Top, int Width, int Height);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10014), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void BringToFront();
        [DispId(0x10015), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void Cut();
        /// <summary>
        /// Unlike Cut, this member is not marked hidden, so it shows in type-library listings.
        /// </summary>
        [DispId(0x10016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Delete();
        /// <summary>
        /// The copy is returned as a typed ActiveXControl interface rather than a plain object.
        /// </summary>
        [DispId(0x10017), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ActiveXControl Duplicate();
        /// <summary>
        /// The grouped controls come back as a GroupObject interface, not as another control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10018), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern GroupObject Group();
        /// <summary>
        /// Looks up one control by integer index through DispId 0x10019.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10019)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ActiveXControl Item(int Index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001A), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void Select();
        [DispId(0x1001B), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void SendToBack();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001C)]
        public virtual extern void CopyPicture([Optional, MarshalAs(UnmanagedType.Struct)] object Appearance, [Optional, MarshalAs(UnmanagedType.Struct)] object Format);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001D), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void Copy();
        /// <summary>
        /// The name is marshalled as a BSTR, and the match comes back as a typed control interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001E)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ActiveXControl NamedItem([MarshalAs(UnmanagedType.BStr)] string ItemName);
        /// <summary>
        /// Unlike Add, this takes an extra ObjectType VARIANT and returns an untyped IDispatch
        /// object, so callers must cast the result or use late binding.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object AddControl(int Left, int Top, int Width, int Height, [MarshalAs(UnmanagedType.Struct)] object ObjectType);
    }
}
