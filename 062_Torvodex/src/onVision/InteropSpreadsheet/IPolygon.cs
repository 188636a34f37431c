/*
 * Declares the dispatch-only COM contract for one polygon shape in the spreadsheet component:
 * stacking order, copying, selection, saving as an image file and editing its vertices. Calls are
 * resolved by DispId through IDispatch, and these ids belong to this interface alone; the same
 * member names sit at other ids in IPolygons (BringToFront is 65558 here but 65556 there), so ids
 * must not be copied between the two. AddVertex and Reshape use the low ids 2 and 3, apart from
 * the 65558 to 65564 block.
 */
using System;

namespace Torvodex.onVision.InteropSpreadsheet
{
    /// <summary>
    /// Spreadsheet Polygon Define Interface
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("5D499BA5-32A9-48DE-931C-E273E233575E")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IPolygon
    {

        /// <summary>
        /// Every member below pairs InternalCall with PreserveSig, so its body comes from the
        /// runtime's COM bridge and the call goes out under the DispId shown.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65558)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void BringToFront();

        /// <summary>
        /// FHidden only hides Copy from browsing tools; Select and GetObjectOffset carry the same
        /// flag and stay callable.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65559)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Copy();

        /// <summary>
        /// Appearance and Format are optional VARIANTs, so a caller may omit either or both.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65560)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void CopyPicture([System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Appearance ,  [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Format );

        [System.Runtime.InteropServices.DispIdAttribute(65561)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Select();

        /// <summary>
        /// The outcome comes back as a bool for the caller to test; the path crosses as a BSTR and
        /// FileFormat is a plain int code that only the component interprets.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65562)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        bool SavePicture( [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName ,  int FileFormat );

        [System.Runtime.InteropServices.DispIdAttribute(65563)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void SendToBack();

        /// <summary>
        /// Both arguments are passed by reference, so the component writes into the caller's
        /// variables: with int x = 0, y = 0, after GetObjectOffset(ref x, ref y) x and y hold
        /// whatever offset the component reports.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65564)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void GetObjectOffset(ref int pX ,  ref int pY );

        /// <summary>
        /// Each call passes one point as a Left and Top pair of ints, with no checks on the managed
        /// side.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void AddVertex( int Left ,  int Top );

        /// <summary>
        /// Vertex and Insert are required, while Left and Top are optional VARIANTs, so a call such
        /// as Reshape(2, false) supplies only the vertex position and the flag.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Reshape( int Vertex ,  bool Insert ,  [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Left ,  [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Top );

    }
}
