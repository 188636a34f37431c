/*
 * Wraps a dispatch-only COM dialog with one Show call that the runtime forwards by id and whose
 * boolean it returns.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, Guid("3BB0F666-EEC7-4EAB-86EC-0B74902512B6"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDialogZoom
    {
        /// <summary>
        /// Invoked through IDispatch with DispId 2; the name Show plays no part in choosing the
        /// member.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
