/*
 * Declares a late-bound COM dialog interface whose only call, Show, is dispatched by id and
 * returns a boolean.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, Guid("B99F4D3F-902F-4535-8EC5-0F9481BDF147"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDialogColumns
    {
        /// <summary>
        /// Resolved through IDispatch by DispId 4, so the id, not the method name, decides which
        /// server member runs.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
