/*
 * Declares COM-creatable wrappers for a set of dialog objects, one class per dialog, each tied to
 * its own class GUID and exposing a single extern Show method. Using new on a class asks COM for
 * the object under that GUID. Calling Show is forwarded by the runtime through the dialog's
 * interface, and its bool result comes back from the COM side. The classes keep no managed state
 * and need no call order beyond creating an instance before calling Show.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// FHidden keeps these coclasses out of type-library browsers while FCanCreate still marks them
    /// creatable. ClassInterface None means callers work through the paired interfaces rather than
    /// a generated class interface.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, Guid("F35005BC-FDD2-48DF-B53E-7B1D9D86D00E"), TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), ClassInterface(ClassInterfaceType.None)]
    public class DialogAutoFillClass : IDialogAutoFill, DialogAutoFill
    {
        /// <summary>
        /// Show's dispatch number differs between dialogs: 6 here, 8 for AutoFormat, 0x26 for Cells
        /// and 2 for several others. Each DispId is looked up within its own interface, so equal
        /// numbers across classes do not clash, but each must match its type library entry.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Show();
    }

    [System.Runtime.InteropServices.ComImport, TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), ClassInterface(ClassInterfaceType.None), Guid("B4E3D0B5-EC3E-47F1-A0D4-4748ED2B652D")]
    public class DialogAutoFormatClass : IDialogAutoFormat, DialogAutoFormat
    {
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Show();
    }

    [ComImport, TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), Guid("3CDF43E4-5B18-4CAB-808E-136DF00C81B4"), ClassInterface(ClassInterfaceType.None)]
    public class DialogCellsClass : IDialogCells, DialogCells
    {
        /// <summary>
        /// The bool result is marshalled by default as a COM VARIANT_BOOL, which the runtime
        /// converts to true or false.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x26)]
        public virtual extern bool Show();
    }

    [ClassInterface(ClassInterfaceType.None), ComImport, TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), Guid("84A8A7B0-A262-4CAC-A0D3-EE319663B48D")]
    public class DialogColumnsClass : IDialogColumns, DialogColumns
    {
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Show();
    }

    [TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), Guid("D78B6285-65E2-41FF-9A60-5D3482906F14"), ClassInterface(ClassInterfaceType.None), ComImport]
    public class DialogDeleteCellsClass : IDialogDeleteCells, DialogDeleteCells
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern bool Show();
    }

    [TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), ClassInterface(ClassInterfaceType.None), Guid("3EC29882-FF92-4D88-9B45-64C2C2D67C19"), ComImport]
    public class DialogDeleteContentsClass : IDialogDeleteContents, DialogDeleteContents
    {
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Show();
    }

    [ClassInterface(ClassInterfaceType.None), ComImport, TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), Guid("C62CF0FB-A28E-4F69-9EA2-D5870D24673C")]
    public class DialogDrawingObjectsClass : IDialogDrawingObjects, DialogDrawingObjects
    {
        [DispId(0x2f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Show();
    }

    [ComImport, Guid("8AE6BE50-C8FE-4708-A447-C26515E73A24"), TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), ClassInterface(ClassInterfaceType.None)]
    public class DialogInsertCellsClass : IDialogInsertCells, DialogInsertCells
    {
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Show();
    }

    [ClassInterface(ClassInterfaceType.None), Guid("F32F90BF-935E-48A3-BBDC-6D87F939F838"), TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), ComImport]
    public class DialogInsertFunctionClass : IDialogInsertFunction, DialogInsertFunction
    {
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Show();
    }

    [TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), ClassInterface(ClassInterfaceType.None), Guid("1893EC4D-65BB-43B1-90CC-0B8FB6E63086"), ComImport]
    public class DialogInsertNoteClass : IDialogInsertNote, DialogInsertNote
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern bool Show();
    }

    [TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), Guid("4B49175D-5281-41E7-A00E-A7CC987D9EF7"), ClassInterface(ClassInterfaceType.None), ComImport]
    public class DialogRowsClass : IDialogRows, DialogRows
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern bool Show();
    }

    [ClassInterface(ClassInterfaceType.None), Guid("470BFB5E-B8FF-4977-9AD8-3F91E3F685A1"), ComImport, TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate))]
    public class DialogSheetClass : IDialogSheet, DialogSheet
    {
        /// <summary>
        /// DialogSheet's Show shares DispId 3 with DialogInsertFunction, and DialogRows shares 6
        /// with DialogAutoFill. These matches are per interface only, so a class copied as a
        /// template for a new dialog still needs the DispId from that dialog's own interface.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Show();
    }

    [TypeLibType((TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate)), ClassInterface(ClassInterfaceType.None), ComImport, Guid("545061F1-20AA-4342-8A27-C27AD53A3BDC")]
    public class DialogZoomClass : IDialogZoom, DialogZoom
    {
        /// <summary>
        /// A new dialog class follows the same pattern: ComImport, its own Guid, the FHidden and
        /// FCanCreate flags, and a DispId taken from its interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern bool Show();
    }
}
