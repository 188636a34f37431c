/*
 * Wraps a dispatch-only COM dialog with a single Show call that the runtime forwards to the server
 * by DispId.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, Guid("221DD0A1-CBB4-4475-B5A1-3D4DDFE042A1"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDialogDeleteCells
    {
        /// <summary>
        /// DispId 2 here is scoped to this interface, so other dialog interfaces can reuse the same
        /// number without conflict.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
