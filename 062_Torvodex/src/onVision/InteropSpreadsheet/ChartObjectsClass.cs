/*
 * Binds managed code to a COM collection of chart objects. Each method is extern with no body, so
 * the runtime forwards the call to the COM object behind this class, picking the member by its
 * DispId. Add, Item, NamedItem and Duplicate hand back ChartObject interface wrappers and Group
 * hands back a GroupObject, so the result of one call can feed the next.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterface None generates no class interface, so callers reach members through
    /// IChartObjects or ChartObjects. With ComImport and FCanCreate, using new on this class asks
    /// COM for the object registered under the Guid.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("981DEA7C-AB85-42AD-ADD3-5EB140631689"), ComImport]
    public class ChartObjectsClass : IChartObjects, ChartObjects
    {
        /// <summary>
        /// DispIds here run without gaps from 0x10013 for Add to 0x1001e for NamedItem, the same
        /// numbers DrawObjectsClass uses for its members of the same names. Keep them matched to
        /// the COM type library, since a changed number calls a different member or fails.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x10013), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ChartObject Add(int Left, int Top, int Width, int Height);
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x10014), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void BringToFront();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10015), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void Cut();
        [DispId(0x10016), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Delete();
        [DispId(0x10017), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ChartObject Duplicate();
        [DispId(0x10018), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern GroupObject Group();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10019)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ChartObject Item(int Index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001a)]
        public virtual extern void Select();
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x1001b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SendToBack();
        /// <summary>
        /// Both arguments travel as VARIANTs, and because they are marked Optional, C# callers may
        /// leave either out and the compiler passes Type.Missing in its place.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001c)]
        public virtual extern void CopyPicture([MarshalAs(UnmanagedType.Struct), Optional] object Appearance, [MarshalAs(UnmanagedType.Struct), Optional] object Format);
        [DispId(0x1001d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void Copy();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1001e)] [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ChartObject NamedItem([MarshalAs(UnmanagedType.BStr)] string ItemName);
    }
}
