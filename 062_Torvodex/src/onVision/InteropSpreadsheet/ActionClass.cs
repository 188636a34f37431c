/*
 * COM class wrapper for an action. Its one declared member looks up a parameter by index, and the
 * runtime forwards that call to the COM object.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System;
    using System.CodeDom.Compiler;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [TypeLibType((short) 2), Guid("AECBFABF-07FE-4E14-A998-8F834CC3AECC"), ClassInterface((short) 0), ComImport]
    public class ActionClass : IAction, Action
    {
        /// <summary>
        /// Late-bound callers reach this member through DispId 6, and the result is marshalled back
        /// as a COM interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ActionParameter Parameter(int Index);
    }
}
