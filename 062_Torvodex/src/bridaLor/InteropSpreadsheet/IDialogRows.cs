/*
 * Wraps a dispatch-only COM dialog exposing one late-bound Show call that returns the server's
 * boolean result.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, Guid("B3AE8B3D-D646-4B4E-927F-1253015FDA75"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDialogRows
    {
        /// <summary>
        /// Resolved through IDispatch by DispId 6, so a mismatch surfaces only when the call runs.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
