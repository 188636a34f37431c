/*
 * Provides COM-backed wrappers for a single drawing object and for a collection of them. The
 * collection's Add, Item, NamedItem and Duplicate return DrawObject interfaces, the same interface
 * DrawObjectClass implements, while Group returns a GroupObject. Every method is extern, is
 * forwarded by the runtime to the COM object by its DispId, and keeps no managed state.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// With ComImport and FCanCreate, using new on this class asks COM for the object registered
    /// under the Guid. Its DispIds start at 0x10016 and do not line up with the same-named members
    /// of DrawObjectsClass, so the two cannot be swapped in late-bound calls.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("8E75525B-4CF7-407F-8BB1-9EE4289206B4")]
    public class DrawObjectClass : IDrawObject, DrawObject
    {
        [DispId(0x10016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void BringToFront();
        [DispId(0x10017), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Copy();
        [DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void CopyPicture([Optional, MarshalAs(UnmanagedType.Struct)] object Appearance, [Optional, MarshalAs(UnmanagedType.Struct)] object Format);
        [DispId(0x10019), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Select();
        /// <summary>
        /// FileName travels as a BSTR and FileFormat as a plain int. The bool result comes from the
        /// COM object, so callers need to check it.
        /// </summary>
        [DispId(0x1001a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SavePicture([MarshalAs(UnmanagedType.BStr)] string FileName, int FileFormat);
        [DispId(0x1001b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SendToBack();
        /// <summary>
        /// Both coordinates pass by reference, so the COM object can write into pX and pY. Callers
        /// must supply initialized variables because ref, unlike out, requires definite assignment.
        /// </summary>
        [DispId(0x1001c), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void GetObjectOffset(ref int pX, ref int pY);
    }

    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("A51E6B16-079F-4C8E-9BB2-C304696F17AF")]
    public class DrawObjectsClass : IDrawObjects, DrawObjects
    {
        /// <summary>
        /// These DispIds, 0x10013 to 0x1001e, mirror ChartObjectsClass member for member. The
        /// returned interface pointer is wrapped in a runtime callable wrapper typed as DrawObject.
        /// </summary>
        [DispId(0x10013), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DrawObject Add(int Left, int Top, int Width, int Height);
        [DispId(0x10014), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void BringToFront();
        [DispId(0x10015), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Cut();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10016)]
        public virtual extern void Delete();
        [DispId(0x10017), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DrawObject Duplicate();
        [DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern GroupObject Group();
        [DispId(0x10019), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DrawObject Item(int Index);
        [DispId(0x1001a), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Select();
        [DispId(0x1001b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SendToBack();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001c)]
        public virtual extern void CopyPicture([Optional, MarshalAs(UnmanagedType.Struct)] object Appearance, [Optional, MarshalAs(UnmanagedType.Struct)] object Format);
        [DispId(0x1001d), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Copy();
        /// <summary>
        /// ItemName is marshalled as a BSTR, so this lookup goes by name string, while Item takes
        /// an int index.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001e)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DrawObject NamedItem([MarshalAs(UnmanagedType.BStr)] string ItemName);
    }
}
