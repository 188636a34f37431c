// Stand-in for the Vision Excel add-in LsAgXLB.xla (its VBA macros), which is not to be had. The Excel
// stand-in plays an opened LsAgXLB.xla with this class (ApplicationClass.LoadAddIn), one instance for each
// Excel. The add-in is the engine's client inside Excel and is not rebuilt: its logon checks the user
// against the ICE engine stand-in (appSettings "LsAgEx10p1.Users") and keeps the user for that Excel; its
// recalculation checks the logon, the open workbook and the worksheets it is named and marks the workbook
// changed, but fetches no values, as no engine stands behind the workbook's Vision formulas here.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
using LsAgEx10p1;
using Microsoft.Office.Interop.Excel;

namespace LsAgXLB
{
    public class AddIn : IAddInWorkbook
    {
        // Excel's error code for a failed macro, and VBA's "Subscript out of range".
        private const int MacroFailed = unchecked((int)0x800A03EC);
        private const int SubscriptOutOfRange = unchecked((int)0x8002000B);

        private ApplicationClass _excel;
        private string _user;

        public IDictionary<string, Func<object[], object>> Open(ApplicationClass excel, Workbook book)
        {
            _excel = excel;
            return new Dictionary<string, Func<object[], object>>
            {
                { "AgXLB_ValidateUser", a => ValidateUser(Arg(a, 0), Arg(a, 1)) },
                { "AgXLB_RecalculateWorkbook", a => Recalculate(Arg(a, 0), null) },
                { "AgXLB_RecalculateWorksheet", a => Recalculate(Arg(a, 0), Arg(a, 1)) },
            };
        }

        /// <summary>Logs the user on to Vision; true when the engine accepts the name and password.</summary>
        private object ValidateUser(string user, string password)
        {
            LsExecInterface engine = new LsExecInterfaceClass();
            bool valid = engine.ValidateUser(ref user, ref password);
            _user = valid ? user : null;
            return valid;
        }

        /// <summary>The open workbook of that name, or only its named worksheet, for the logged-on user.</summary>
        private object Recalculate(string bookName, string sheetName)
        {
            if (_user == null)
                throw new COMException("No user is logged on to Vision.", MacroFailed);
            Workbook book = _excel.Workbooks[bookName];
            if (sheetName != null && book.Sheets[sheetName] == null)
                throw new COMException("Subscript out of range: the workbook " + book.Name + " has no worksheet " + sheetName + ".", SubscriptOutOfRange);
            book.Saved = false;
            return null;
        }

        private static string Arg(object[] args, int index)
        {
            return index < args.Length && !(args[index] is Missing) ? Convert.ToString(args[index]) : null;
        }
    }
}
