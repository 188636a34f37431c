/*
 * Wraps a COM dialog reached only through IDispatch, exposing just Show, whose boolean result is
 * passed straight back.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("E38D276B-8B7B-407C-A228-36A6A72A6630")]
    public interface IDialogCells
    {
        /// <summary>
        /// DispId 0x26 picks the member on the server; the signature is not checked against it at
        /// compile time.
        /// </summary>
        [DispId(0x26), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
