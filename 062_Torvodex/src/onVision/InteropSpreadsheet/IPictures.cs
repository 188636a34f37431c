/*
 * Declares the dispatch-only COM contract for a collection of pictures in the spreadsheet
 * component, so managed code can add, look up, reorder, copy and delete them through late-bound
 * calls. Every member here carries a DispId and is reached through IDispatch by that number rather
 * than by vtable slot, so the numbers, not the declaration order, decide which member the
 * component runs. Add, Item, NamedItem and Duplicate each hand back an EditorPicture wrapper for
 * one item, while Group returns a GroupObject.
 */
using System;

namespace Torvodex.onVision.InteropSpreadsheet
{
    /// <summary>
    /// Casting a COM object to this interface queries for the GUID below, so it must equal the
    /// component's interface id or the cast fails; InterfaceIsIDispatch sends each call through
    /// IDispatch::Invoke, and FHidden only keeps the type out of object browsers.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("935D83FA-1F21-4376-A432-4CDD9E1E040B")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IPictures
    {

        /// <summary>
        /// The four ints go to the component unchanged and nothing on the managed side checks them,
        /// so zero or negative sizes are the component's to accept or reject; the result is
        /// marshaled as a COM interface and wrapped as EditorPicture.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65555)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        EditorPicture Add( int Left ,  int Top ,  int Width ,  int Height );

        /// <summary>
        /// InternalCall together with PreserveSig marks a member whose body is supplied by the
        /// runtime's COM bridge, and the same pair sits on every member of this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65556)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void BringToFront();

        /// <summary>
        /// FHidden hides Cut from browsing tools without stopping calls to it; Duplicate, Group,
        /// Select and Copy carry the same flag.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65557)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Cut();

        [System.Runtime.InteropServices.DispIdAttribute(65558)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Delete();

        [System.Runtime.InteropServices.DispIdAttribute(65559)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        EditorPicture Duplicate();

        [System.Runtime.InteropServices.DispIdAttribute(65560)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        GroupObject Group();

        /// <summary>
        /// Whether Index starts at 0 or 1, and what an out-of-range value does, is decided by the
        /// component, since this declaration passes the int straight through.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65561)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        EditorPicture Item( int Index );

        [System.Runtime.InteropServices.DispIdAttribute(65562)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Select();

        [System.Runtime.InteropServices.DispIdAttribute(65563)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void SendToBack();

        /// <summary>
        /// Both arguments are optional and marshal as VARIANTs, so a call may supply neither, one
        /// or both of them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65564)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void CopyPicture([System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Appearance ,  [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Struct)] System.Object Format );

        [System.Runtime.InteropServices.DispIdAttribute(65565)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]


        void Copy();

        /// <summary>
        /// The name crosses as a BSTR, and a lookup by name returns the same EditorPicture wrapper
        /// type that Item returns for a lookup by index.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65566)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.Interface)]


        EditorPicture NamedItem( [System.Runtime.InteropServices.MarshalAsAttribute( System.Runtime.InteropServices.UnmanagedType.BStr)] string ItemName );

    }
}
