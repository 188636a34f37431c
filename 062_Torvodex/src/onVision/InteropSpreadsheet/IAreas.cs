/*
 * Declares a dispatch-only COM interface whose only member, Item, takes Index as an optional
 * VARIANT, so any type or no value can be passed, and returns a Range.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet {
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), Guid("BB0093A1-D74D-4768-82F8-80FC447F3D33")]
    public interface IAreas {
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Range Item([MarshalAs(UnmanagedType.Struct), Optional] object Index);
    }
}
