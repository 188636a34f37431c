// Stand-in for the ICE engine's COM server LsAgEx10p1.LsExecInterface (CLSID BC22D6A5-...). The
// engine is not rebuilt: this plain stand-in checks the login against the users that the host's
// appSettings key "LsAgEx10p1.Users" lists ("name=password;..."), reads the workbook that it keeps
// in the .ice file as XML (see Workbook.cs), and for Execute writes the PDF, HTML and Office
// outputs that the instruction text asks for, each listing the chosen sheets and prompt values.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml.Serialization;

namespace LsAgEx10p1
{
    public interface LsExecInterface
    {
        string ErrorDescription { get; }
        bool ValidateUser(ref string user, ref string password);
        void LoadWorkbook(ref LS_ALERT_EXEC_WORKBOOK workbook, ref string fileName, ref string user, ref string password, ref bool loadValues);
        void Execute(ref string condition, ref double uid, ref string user, ref string result);
        void StopRunning();
    }

    [Guid("BC22D6A5-D62F-4DD2-9888-FDCDBA0EC0C6")]
    [ProgId("LsAgEx10p1.LsExecInterface")]
    [ClassInterface(ClassInterfaceType.None)]
    public class LsExecInterfaceClass : LsExecInterface
    {
        public const string USERS_SETTING = "LsAgEx10p1.Users";

        private string _error = string.Empty;
        private string _validatedUser;

        public string ErrorDescription
        {
            get { return _error; }
        }

        public bool ValidateUser(ref string user, ref string password)
        {
            string known;
            if (user == null || !Users().TryGetValue(user, out known))
            {
                _error = "IS_USER_NOT_FOUND";
                return false;
            }
            if (known != (password ?? string.Empty))
            {
                _error = "IS_PASSWORD_INVALID";
                return false;
            }
            _error = string.Empty;
            _validatedUser = user;
            return true;
        }

        public void LoadWorkbook(ref LS_ALERT_EXEC_WORKBOOK workbook, ref string fileName, ref string user, ref string password, ref bool loadValues)
        {
            _error = string.Empty;
            if (_validatedUser == null || _validatedUser != user)
            {
                _error = "IS_USER_NOT_FOUND";
                return;
            }
            try
            {
                workbook = Read(fileName);
            }
            catch (Exception e)
            {
                _error = "IS_FILE_INVALID: " + e.Message;
            }
        }

        public void Execute(ref string condition, ref double uid, ref string user, ref string result)
        {
            if (user == null || !Users().ContainsKey(user))
            {
                throw new COMException("IS_USER_NOT_FOUND");
            }
            // Each line is Name=value; a function line opens a section that FunctionEXECEND closes.
            Dictionary<string, string> section = new Dictionary<string, string>();
            List<string> prompts = new List<string>();
            string file = null, function = null;
            LS_ALERT_EXEC_WORKBOOK workbook = new LS_ALERT_EXEC_WORKBOOK();
            foreach (string line in condition.Split(new[] { "\r\n", "\n" }, StringSplitOptions.None))
            {
                int eq = line.IndexOf('=');
                if (eq < 0) continue;
                string name = line.Substring(0, eq), value = line.Substring(eq + 1);
                if (name == "ExecFilename")
                {
                    file = value;
                    workbook = Read(file);
                }
                else if (name == "PromptCode") prompts.Add(value);
                else if (name == "PromptValueFrom" || name == "PromptValueTo") prompts[prompts.Count - 1] += (name == "PromptValueFrom" ? " from " : " to ") + value;
                else if (name.StartsWith("Function") && name != "FunctionEXECEND" && name != "FunctionEND")
                {
                    function = name;
                    section.Clear();
                    section[name] = value;
                }
                else if (name == "FunctionEXECEND" || name == "FunctionEND")
                {
                    Output(function, section, workbook, file, prompts);
                    function = null;
                }
                else section[name] = value;
            }
            result = string.Empty;
        }

        public void StopRunning()
        {
            _validatedUser = null;
        }

        private static void Output(string function, Dictionary<string, string> section, LS_ALERT_EXEC_WORKBOOK workbook, string file, List<string> prompts)
        {
            string kind = function == null ? null : function.Substring("FunctionEXEC".Length > function.Length ? 0 : "FunctionEXEC".Length);
            string enabled;
            if (kind == null || !section.TryGetValue(function, out enabled) || enabled != "1") return;
            string target, sheets;
            if (!section.TryGetValue("Exec" + kind + "Filename", out target) || string.IsNullOrEmpty(target)) return;
            section.TryGetValue("Exec" + kind + "SelectedSheets", out sheets);

            List<string> lines = new List<string>();
            lines.Add("Workbook: " + Path.GetFileName(file));
            foreach (string id in (sheets ?? string.Empty).Split(new[] { '{', '}' }, StringSplitOptions.RemoveEmptyEntries))
            {
                if (id.StartsWith("*")) continue;
                lines.Add("Sheet " + id + ": " + SheetTitle(workbook, id));
            }
            foreach (string p in prompts) lines.Add("Prompt " + p);

            if (kind == "PDF") WritePdf(target, lines);
            else if (kind == "HTML") File.WriteAllText(target, "<html><body><p>" + string.Join("</p><p>", lines.ConvertAll(System.Security.SecurityElement.Escape).ToArray()) + "</p></body></html>");
            else if (kind == "OFFICE") File.WriteAllLines(target.EndsWith(".*") ? target.Substring(0, target.Length - 2) + ".xls" : target, lines.ToArray());
        }

        private static string SheetTitle(LS_ALERT_EXEC_WORKBOOK workbook, string id)
        {
            if (workbook.PrimarySheets.Sheets != null)
                foreach (LS_ALERT_EXEC_PRIMARY_SHEET s in workbook.PrimarySheets.Sheets)
                    if (s.SheetID.ToString() == id) return s.Title;
            if (workbook.Macros.Macros != null)
                foreach (LS_ALERT_EXEC_MACRO m in workbook.Macros.Macros)
                    if (m.Tree.Nodes != null)
                        foreach (LS_ALERT_EXEC_MACRO_TREE_DATA n in m.Tree.Nodes)
                            if (n.SheetID.ToString() == id) return n.Text;
            return string.Empty;
        }

        /// <summary>A one-page PDF with one text line per entry.</summary>
        private static void WritePdf(string target, List<string> lines)
        {
            StringBuilder text = new StringBuilder("BT /F1 12 Tf 50 800 Td 14 TL\n");
            foreach (string l in lines) text.Append("(" + l.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)") + ") '\n");
            text.Append("ET");
            string[] objects = {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>",
                "<< /Length " + Encoding.ASCII.GetByteCount(text.ToString()) + " >>\nstream\n" + text + "\nendstream" };
            StringBuilder pdf = new StringBuilder("%PDF-1.4\n");
            List<int> offsets = new List<int>();
            for (int i = 0; i < objects.Length; i++)
            {
                offsets.Add(Encoding.ASCII.GetByteCount(pdf.ToString()));
                pdf.Append((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
            }
            int xref = Encoding.ASCII.GetByteCount(pdf.ToString());
            pdf.Append("xref\n0 " + (objects.Length + 1) + "\n0000000000 65535 f \n");
            foreach (int o in offsets) pdf.Append(o.ToString("D10") + " 00000 n \n");
            pdf.Append("trailer\n<< /Size " + (objects.Length + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            File.WriteAllBytes(target, Encoding.ASCII.GetBytes(pdf.ToString()));
        }

        private static LS_ALERT_EXEC_WORKBOOK Read(string fileName)
        {
            using (FileStream stream = File.OpenRead(fileName))
            {
                return (LS_ALERT_EXEC_WORKBOOK)new XmlSerializer(typeof(LS_ALERT_EXEC_WORKBOOK)).Deserialize(stream);
            }
        }

        private static Dictionary<string, string> Users()
        {
            Dictionary<string, string> users = new Dictionary<string, string>();
            string value = ConfigurationManager.AppSettings[USERS_SETTING] ?? string.Empty;
            foreach (string pair in value.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int eq = pair.IndexOf('=');
                if (eq > 0) users[pair.Substring(0, eq)] = pair.Substring(eq + 1);
            }
            return users;
        }
    }
}
