/*
 * Declares a late-bound COM dialog interface with one member, Show, dispatched through IDispatch
 * and returning a boolean from the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("67383661-3A5C-4C11-B68A-5C3ED2B15852")]
    public interface IDialogInsertCells
    {
        /// <summary>
        /// DispId 2 is local to this interface, so sharing the number with other dialogs here
        /// causes no clash.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        bool Show();
    }
}
