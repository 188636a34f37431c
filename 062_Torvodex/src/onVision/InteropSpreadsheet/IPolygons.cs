/*
 * Declares the dispatch-only COM contract for a set of polygons in the spreadsheet component,
 * combining collection members such as Add, Item, NamedItem, Delete and Group with the vertex
 * members AddVertex and Reshape that IPolygon also has. Each call goes through IDispatch by
 * DispId, and the 65555 to 65566 block matches IPictures member for member, hidden flags included,
 * with Polygon in place of EditorPicture. Add, Duplicate, Item and NamedItem return a Polygon
 * wrapper that the caller then works with through IPolygon-style members.
 */
using System;

namespace Torvodex.onVision.InteropSpreadsheet
{
    /// <summary>
    /// Spreadsheet Polygon Define Interface
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("6BD17E42-47E7-4153-ACA2-B62EDBA48C04")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IPolygons
    {

        /// <summary>
        /// The four ints go to the component unchanged and nothing here range-checks them; the new
        /// shape returns as a COM interface pointer wrapped as Polygon.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65555)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        Polygon Add( int Left ,  int Top ,  int Width ,  int Height );

        /// <summary>
        /// Declared on the collection with no index argument, and at a different DispId from
        /// BringToFront on IPolygon, so the two calls are not interchangeable.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65556)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void BringToFront();

        /// <summary>
        /// FHidden hides Cut from browsing tools but leaves it callable; Duplicate, Group, Select
        /// and Copy carry the same flag.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65557)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Cut();

        [System.Runtime.InteropServices.DispIdAttribute(65558)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Delete();

        /// <summary>
        /// Returns its result through the same interface marshaling as Add, wrapped as Polygon.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65559)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        Polygon Duplicate();

        /// <summary>
        /// The result is a GroupObject rather than a Polygon, so code that groups shapes must
        /// switch to that type's members afterwards.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65560)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        GroupObject Group();

        /// <summary>
        /// The int goes to the component unchanged, so whether indexes start at 0 or 1 and what an
        /// out-of-range value does are decided there.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65561)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        Polygon Item( int Index );

        [System.Runtime.InteropServices.DispIdAttribute(65562)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Select();

        [System.Runtime.InteropServices.DispIdAttribute(65563)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void SendToBack();

        /// <summary>
        /// Both arguments are optional VARIANTs, so a call may leave out either or both.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65564)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void CopyPicture([System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Appearance ,  [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Format );

        [System.Runtime.InteropServices.DispIdAttribute(65565)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Copy();

        /// <summary>
        /// The name crosses as a BSTR; a lookup by name gives the same Polygon wrapper type that a
        /// lookup by index gives.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65566)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        Polygon NamedItem( [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.BStr)] string ItemName );

        /// <summary>
        /// Uses DispId 2, as AddVertex on IPolygon does, so calls on either interface reach the
        /// component under the same id.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void AddVertex( int Left ,  int Top );

        /// <summary>
        /// Vertex and Insert must be given, while Left and Top are optional VARIANTs, so Reshape(2,
        /// false) is a valid call that supplies no coordinates.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Reshape( int Vertex ,  bool Insert ,  [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Left ,  [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Top );

    }
}
