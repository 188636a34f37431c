/*
 * Declares a dispatch-only COM interface with two members: Insert sends its text as a BSTR under
 * DispId 8, and Delete takes no arguments under DispId 9.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet {
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("7CD06919-4EE5-48A9-B817-F7E4991B792C"), ComImport]
    public interface ICharacters {
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Insert([MarshalAs(UnmanagedType.BStr)] string Text);
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
    }
}
