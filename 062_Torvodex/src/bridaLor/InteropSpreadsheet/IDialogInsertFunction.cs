/*
 * Wraps a dispatch-only COM dialog whose Show call has no managed body and is forwarded by the
 * runtime to the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), Guid("DE51B1B6-F190-475A-98FA-0EF4C0791B66"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDialogInsertFunction
    {
        /// <summary>
        /// Invoked by DispId 3 through IDispatch; the bool result comes back unchanged from the
        /// server.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
