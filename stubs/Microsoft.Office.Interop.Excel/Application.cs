// Stand-in for Excel's Application object (Microsoft.Office.Interop.Excel). Excel itself is not rebuilt.
// Run calls a macro that the host program has loaded into this stand-in, or one of an add-in workbook
// (.xla) that was opened and has a stand-in of its own, as Excel runs a macro of an open workbook or
// add-in; a macro that is not loaded fails as it does in Excel.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public partial interface _Application
    {
        /// <summary>Runs a macro by name with up to 30 arguments; returns the macro's result.</summary>
        object Run([Optional] object Macro,
            [Optional] object Arg1, [Optional] object Arg2, [Optional] object Arg3, [Optional] object Arg4, [Optional] object Arg5,
            [Optional] object Arg6, [Optional] object Arg7, [Optional] object Arg8, [Optional] object Arg9, [Optional] object Arg10,
            [Optional] object Arg11, [Optional] object Arg12, [Optional] object Arg13, [Optional] object Arg14, [Optional] object Arg15,
            [Optional] object Arg16, [Optional] object Arg17, [Optional] object Arg18, [Optional] object Arg19, [Optional] object Arg20,
            [Optional] object Arg21, [Optional] object Arg22, [Optional] object Arg23, [Optional] object Arg24, [Optional] object Arg25,
            [Optional] object Arg26, [Optional] object Arg27, [Optional] object Arg28, [Optional] object Arg29, [Optional] object Arg30);
    }

    public partial interface Application : _Application
    {
    }

    public partial class ApplicationClass : Application
    {
        // Excel's error code for a macro it cannot run.
        private const int CannotRunMacro = unchecked((int)0x800A03EC);

        /// <summary>
        /// Stand-in only: the macros of the open workbooks and add-ins, by the name that Run is given
        /// (compared without case). Each gets the arguments that were passed; an omitted argument in the
        /// middle arrives as Missing.Value, trailing omitted ones are left off.
        /// </summary>
        public IDictionary<string, Func<object[], object>> Macros { get; } =
            new Dictionary<string, Func<object[], object>>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// Stand-in only: raised by each Excel as it starts, so that the host loads into it the add-ins
        /// that Excel loads at start-up (their macros into Macros), also into an Excel that the program
        /// starts itself (CreateObject, new Application).
        /// </summary>
        public static event Action<ApplicationClass> Started;

        public ApplicationClass()
        {
            _workbooks = new Workbooks(this);
            Started?.Invoke(this);
        }

        /// <summary>
        /// Stand-in only: the stand-in reads no add-in (.xla, .xlam) files, so an add-in workbook that is
        /// opened is played by the assembly of its name from the program's folder (LsAgXLB.xla by
        /// LsAgXLB.dll): each IAddInWorkbook class there is made for the opened workbook, and its macros
        /// are run as Excel runs an add-in's: as "'LsAgXLB.xla'!Name", "LsAgXLB.xla!Name", "LsAgXLB.Name"
        /// (the add-in's project) or "Name". An add-in with no such assembly has no macros here.
        /// </summary>
        internal void LoadAddIn(Workbook book)
        {
            string extension = Path.GetExtension(book.Name);
            if (!string.Equals(extension, ".xla", StringComparison.OrdinalIgnoreCase) && !string.Equals(extension, ".xlam", StringComparison.OrdinalIgnoreCase))
                return;
            string project = Path.GetFileNameWithoutExtension(book.Name);
            Assembly assembly;
            try { assembly = Assembly.Load(project); }
            catch (FileNotFoundException) { return; }
            foreach (Type type in assembly.GetExportedTypes())
            {
                if (type.IsAbstract || !typeof(IAddInWorkbook).IsAssignableFrom(type)) continue;
                foreach (KeyValuePair<string, Func<object[], object>> macro in ((IAddInWorkbook)Activator.CreateInstance(type)).Open(this, book))
                    foreach (string name in new[] { "'" + book.Name + "'!" + macro.Key, book.Name + "!" + macro.Key, project + "." + macro.Key, macro.Key })
                        Macros[name] = macro.Value;
            }
        }

        public object Run([Optional] object Macro,
            [Optional] object Arg1, [Optional] object Arg2, [Optional] object Arg3, [Optional] object Arg4, [Optional] object Arg5,
            [Optional] object Arg6, [Optional] object Arg7, [Optional] object Arg8, [Optional] object Arg9, [Optional] object Arg10,
            [Optional] object Arg11, [Optional] object Arg12, [Optional] object Arg13, [Optional] object Arg14, [Optional] object Arg15,
            [Optional] object Arg16, [Optional] object Arg17, [Optional] object Arg18, [Optional] object Arg19, [Optional] object Arg20,
            [Optional] object Arg21, [Optional] object Arg22, [Optional] object Arg23, [Optional] object Arg24, [Optional] object Arg25,
            [Optional] object Arg26, [Optional] object Arg27, [Optional] object Arg28, [Optional] object Arg29, [Optional] object Arg30)
        {
            object[] all = { Arg1, Arg2, Arg3, Arg4, Arg5, Arg6, Arg7, Arg8, Arg9, Arg10,
                Arg11, Arg12, Arg13, Arg14, Arg15, Arg16, Arg17, Arg18, Arg19, Arg20,
                Arg21, Arg22, Arg23, Arg24, Arg25, Arg26, Arg27, Arg28, Arg29, Arg30 };
            int count = all.Length;
            while (count > 0 && (all[count - 1] == null || all[count - 1] is Missing)) count--;
            object[] args = new object[count];
            Array.Copy(all, args, count);

            string name = Macro as string;
            Func<object[], object> body;
            if (name == null || !Macros.TryGetValue(name, out body))
                throw new COMException("Cannot run the macro '" + name + "'. The macro may not be available in this workbook or all macros may be disabled.", CannotRunMacro);
            return body(args);
        }
    }

    /// <summary>
    /// Stand-in only: the macros of an add-in workbook, which the stand-in can't read from its file
    /// (see ApplicationClass.LoadAddIn).
    /// </summary>
    public interface IAddInWorkbook
    {
        /// <summary>The add-in's macros by name, for the Excel that opened the add-in's workbook.</summary>
        IDictionary<string, Func<object[], object>> Open(ApplicationClass excel, Workbook book);
    }
}
