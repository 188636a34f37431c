/*
 * Wraps a dispatch-only COM dialog whose single member, Show, is late-bound and returns a boolean
 * from the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, Guid("650ADBB8-4549-4B4A-8C70-082FA5CBC5C2"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDialogAutoFill
    {
        /// <summary>
        /// Invoked through IDispatch with DispId 6, so that id must match the one the server
        /// publishes.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
