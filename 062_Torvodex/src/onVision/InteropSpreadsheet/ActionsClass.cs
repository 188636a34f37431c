/*
 * COM class wrapper for a collection of actions. Its one declared member returns a single Action
 * by index through a call that the runtime forwards to the COM object.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System;
    using System.CodeDom.Compiler;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType((short) 2), Guid("FA9D5B18-159D-4E80-BB32-639F98B470F7"), ClassInterface((short) 0)]
    public class ActionsClass : IActions, Actions
    {
        /// <summary>
        /// Dispatched as DispId 4, with the returned Action marshalled as a COM interface pointer.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Action Action(int Index);
    }
}
