// Stand-in for the Vision Excel add-in LsAgXLB.xla (its VBA macros), which is not to be had. The Excel
// stand-in plays an opened LsAgXLB.xla with this class (ApplicationClass.LoadAddIn), one instance for each
// Excel. The add-in is the engine's client inside Excel and is not rebuilt: its logon checks the user
// against the ICE engine stand-in (appSettings "LsAgEx10p1.Users") and keeps the user for that Excel; its
// recalculation checks the logon, the open workbook and the worksheets it is named and marks the workbook
// changed, but fetches no values, as no engine stands behind the workbook's Vision formulas here.
// Its Vision logon (SilentLogon, UserName, Password, Language, Logoff), which the programs on the Vision
// engine call, checks the user against that engine's users (see Engine); its Logon asks for the user in a
// plain logon window of its own.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Agora.Engine;
using LsAgEx10p1;
using Microsoft.Office.Interop.Excel;

namespace LsAgXLB
{
    public class AddIn : IAddInWorkbook
    {
        // Excel's error code for a failed macro, and VBA's "Subscript out of range".
        private const int MacroFailed = unchecked((int)0x800A03EC);
        private const int SubscriptOutOfRange = unchecked((int)0x8002000B);

        // The seed under which the engine's library codes and decodes a password.
        private const string PasswordSeed = "196463696";

        private ApplicationClass _excel;
        private string _user;
        private string _password;
        private int _language;

        /// <summary>
        /// Stand-in only: the started Vision engine that the add-in logs on to. In Excel the add-in starts an
        /// engine client of its own; that start lies behind the engine's key check, which a stand-in does not
        /// pass, so the process that runs Excel's stand-in hands it the engine it has started.
        /// </summary>
        public static csEnginePublic Engine { get; set; }

        public IDictionary<string, Func<object[], object>> Open(ApplicationClass excel, Workbook book)
        {
            _excel = excel;
            return new Dictionary<string, Func<object[], object>>
            {
                { "AgXLB_ValidateUser", a => ValidateUser(Arg(a, 0), Arg(a, 1)) },
                { "AgXLB_RecalculateWorkbook", a => Recalculate(Arg(a, 0), null) },
                { "AgXLB_RecalculateWorksheet", a => Recalculate(Arg(a, 0), Arg(a, 1)) },
                { "AgXLB_RecalculateSpecial", a => RecalculateSpecial(Arg(a, 2)) },
                { "SilentLogon", a => SilentLogon(Arg(a, 0), Arg(a, 1), Arg(a, 2)) },
                { "Logon", a => Logon() },
                { "Logoff", a => { _user = _password = null; _language = 0; return null; } },
                { "UserName", a => _user ?? "" },
                { "Password", a => _user == null ? "" : CodedPassword() },
                { "Language", a => _language },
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

        /// <summary>
        /// Logs the user on to Vision without a dialog: the engine checks the name and password against its
        /// users (the engine's own session is left as it is); a refused logon fails the macro.
        /// </summary>
        private object SilentLogon(string user, string password, string language)
        {
            if (Engine == null)
                throw new COMException("Vision is not started.", MacroFailed);
            string message = "";
            csEngineConstants.LS_USER_LOGON result = Engine.User.LogonSilient(user ?? "", password ?? "", 1, true, false, false, ref message);
            if (result != csEngineConstants.LS_USER_LOGON.IS_OK)
            {
                _user = _password = null;
                throw new COMException(message == "" ? "The Vision logon was refused." : message, MacroFailed);
            }
            _user = Engine.User.Code;
            _password = password ?? "";
            _language = string.IsNullOrEmpty(language) ? 0 : Convert.ToInt32(language);
            return true;
        }

        /// <summary>
        /// Logs a user on to Vision through the add-in's logon window: OK logs the name and password on as
        /// SilentLogon does (a refused logon fails the macro), Cancel leaves the add-in as it was.
        /// </summary>
        private object Logon()
        {
            using (LogonWindow window = new LogonWindow(_user ?? ""))
            {
                if (window.ShowDialog() != DialogResult.OK)
                    return false;
                return SilentLogon(window.User, window.Password, Convert.ToString(_language));
            }
        }

        /// <summary>The add-in's logon window, in its plainest form: user name and password.</summary>
        private sealed class LogonWindow : Form
        {
            private readonly TextBox _user = new TextBox { Name = "UserName", Location = new Point(100, 12), Width = 180 };
            private readonly TextBox _password = new TextBox { Name = "Password", Location = new Point(100, 42), Width = 180, UseSystemPasswordChar = true };

            public LogonWindow(string user)
            {
                Text = "Vision Logon";
                FormBorderStyle = FormBorderStyle.FixedDialog;
                StartPosition = FormStartPosition.CenterScreen;
                MinimizeBox = MaximizeBox = false;
                ClientSize = new Size(300, 110);
                _user.Text = user;
                Button ok = new Button { Name = "OK", Text = "OK", DialogResult = DialogResult.OK, Location = new Point(124, 76) };
                Button cancel = new Button { Name = "Cancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(205, 76) };
                AcceptButton = ok;
                CancelButton = cancel;
                Controls.AddRange(new Control[] {
                    new Label { Text = "User name", Location = new Point(12, 15), AutoSize = true }, _user,
                    new Label { Text = "Password", Location = new Point(12, 45), AutoSize = true }, _password, ok, cancel });
            }

            public string User { get { return _user.Text; } }
            public string Password { get { return _password.Text; } }
        }

        /// <summary>
        /// The logged-on user's password as the add-in hands it out, coded by the engine's library: the
        /// password's length in hex (padded with "S") at 3, its first four characters at 14, the rest at 32.
        /// </summary>
        private string CodedPassword()
        {
            string first = _password.Length > 4 ? _password.Substring(0, 4) : _password;
            string text = "000" + _password.Length.ToString("X").PadRight(3, 'S') + new string('0', 8) + first.PadRight(4, '0')
                + new string('0', 14) + (_password.Length > 4 ? _password.Substring(4) : "");
            string seed = PasswordSeed;
            return Engine.Library.PasswordCode(ref seed, ref text);
        }

        /// <summary>
        /// Recalculates the open workbook of that name (all, Vision or other formulas: the stand-in fetches
        /// no values, so each marks it changed) and leaves it the active workbook.
        /// </summary>
        private object RecalculateSpecial(string bookName)
        {
            Recalculate(bookName, null);
            _excel.Workbooks[bookName].Activate();
            return null;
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
