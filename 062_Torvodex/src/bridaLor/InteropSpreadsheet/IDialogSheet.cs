/*
 * Declares a COM dialog interface reached through IDispatch, whose single Show call is forwarded
 * by DispId and returns a boolean.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.bridaLor.InteropSpreadsheet
{
    [ComImport, Guid("264E0BFB-2F81-4D49-A53A-1F27EE3D46A1"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDialogSheet
    {
        /// <summary>
        /// DispId 3 is scoped to this interface, so other interfaces can reuse the same number.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Show();
    }
}
