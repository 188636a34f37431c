/*
 * Declares a COM dialog interface reachable only through IDispatch, offering one Show call that
 * returns the server's boolean result.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3D80BF49-2A86-4F7B-8A0C-D9A9C2FAAFB4")]
    public interface IDialogDeleteContents
    {
        /// <summary>
        /// Dispatched by DispId 2; this id must match the server, because the runtime uses no
        /// vtable slot here.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
