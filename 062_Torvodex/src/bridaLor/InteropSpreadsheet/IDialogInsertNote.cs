/*
 * Declares a COM dialog interface reached only through IDispatch, with a single Show call
 * returning a boolean.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("D377BAE7-5365-4033-A16F-C37F9EEA0B3C")]
    public interface IDialogInsertNote
    {
        /// <summary>
        /// DispId 2 decides which server member runs, so it must match the id the server publishes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        bool Show();
    }
}
