/*
 * Declares a dispatch-only COM dialog interface with one late-bound call, Show, that returns a
 * boolean result.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("CAE322CC-F372-4E2A-AB86-F24FE33D97BE")]
    public interface IDialogAutoFormat
    {
        /// <summary>
        /// The call is resolved by DispId 8 at run time, so changing that number would reach
        /// another member.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        bool Show();
    }
}
