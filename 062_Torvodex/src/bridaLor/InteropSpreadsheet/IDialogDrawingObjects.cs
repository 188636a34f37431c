/*
 * Wraps a dispatch-only COM dialog exposing Show, which the runtime sends to the server by id and
 * whose boolean it returns.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("AB6AEF49-1C8E-406E-A8DF-5F09C6CC54C0")]
    public interface IDialogDrawingObjects
    {
        /// <summary>
        /// DispId 0x2f selects the member at run time, so a wrong value fails only when the call is
        /// made.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2f)]
        bool Show();
    }
}
