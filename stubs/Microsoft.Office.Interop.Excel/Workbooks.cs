// Stand-in for Excel's workbook objects (Microsoft.Office.Interop.Excel: Application.Workbooks,
// Workbooks, Workbook, Sheets, Worksheet) and the Application members that drive them. Excel
// itself is not rebuilt: Open reads the worksheet names of an .xlsx file (an .xls file opens with
// no worksheets listed), Save and Close keep the file as it is, and Office dialogs are not
// available here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Runtime.InteropServices;
using System.Xml;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlRunAutoMacro
    {
        xlAutoOpen = 1,
        xlAutoClose = 2,
        xlAutoActivate = 3,
        xlAutoDeactivate = 4
    }

    public partial interface _Application
    {
        Workbooks Workbooks { get; }
        bool DisplayAlerts { get; set; }
        bool AlertBeforeOverwriting { get; set; }
        bool Visible { get; set; }
        void Quit();
        /// <summary>Office's FileDialog object of the given MsoFileDialogType.</summary>
        dynamic get_FileDialog(object fileDialogType);
    }

    // "new Application()" makes the stand-in, as the interop assembly's coclass link does.
    [ComImport]
    [Guid("000208D5-0000-0000-C000-000000000046")]
    [CoClass(typeof(ApplicationClass))]
    public partial interface Application
    {
    }

    [Guid("00024500-0000-0000-C000-000000000046")]
    [ProgId("Excel.Application")]
    public partial class ApplicationClass
    {
        private readonly Workbooks _workbooks = new Workbooks();

        public Workbooks Workbooks { get { return _workbooks; } }
        public bool DisplayAlerts { get; set; } = true;
        public bool AlertBeforeOverwriting { get; set; } = true;
        public bool Visible { get; set; }

        public void Quit()
        {
            _workbooks.Clear();
        }

        public dynamic get_FileDialog(object fileDialogType)
        {
            throw new COMException("Office file dialogs are not available in this stand-in.");
        }
    }

    public class Workbooks : IEnumerable
    {
        private readonly List<Workbook> _books = new List<Workbook>();

        /// <summary>Opens a workbook file; a file that does not exist fails as it does in Excel.</summary>
        public Workbook Open(string Filename, [Optional] object UpdateLinks, [Optional] object ReadOnly, [Optional] object Format,
            [Optional] object Password, [Optional] object WriteResPassword, [Optional] object IgnoreReadOnlyRecommended,
            [Optional] object Origin, [Optional] object Delimiter, [Optional] object Editable, [Optional] object Notify,
            [Optional] object Converter, [Optional] object AddToMru, [Optional] object Local, [Optional] object CorruptLoad)
        {
            if (!File.Exists(Filename))
                throw new COMException("'" + Filename + "' could not be found.", unchecked((int)0x800A03EC));
            Workbook book = new WorkbookClass(Filename, this);
            _books.Add(book);
            return book;
        }

        /// <summary>An open workbook by its file name (or its 1-based position).</summary>
        public Workbook this[object Index]
        {
            get
            {
                if (Index is int) return _books[(int)Index - 1];
                foreach (Workbook b in _books)
                    if (string.Equals(b.Name, Index as string, StringComparison.OrdinalIgnoreCase)) return b;
                throw new COMException("Subscript out of range", unchecked((int)0x8002000B));
            }
        }

        public int Count { get { return _books.Count; } }

        public IEnumerator GetEnumerator() { return _books.GetEnumerator(); }

        internal void Remove(Workbook book) { _books.Remove(book); }

        internal void Clear() { _books.Clear(); }
    }

    public interface _Workbook
    {
        string Name { get; }
        string FullName { get; }
        Sheets Sheets { get; }
        void Save();
        void Close([Optional] object SaveChanges, [Optional] object Filename, [Optional] object RouteWorkbook);
        void RunAutoMacros(XlRunAutoMacro Which);
    }

    public interface Workbook : _Workbook
    {
    }

    public class WorkbookClass : Workbook
    {
        private readonly Workbooks _owner;
        private readonly Sheets _sheets = new Sheets();

        internal WorkbookClass(string fileName, Workbooks owner)
        {
            FullName = Path.GetFullPath(fileName);
            _owner = owner;
            if (string.Equals(Path.GetExtension(fileName), ".xlsx", StringComparison.OrdinalIgnoreCase))
            {
                using (ZipArchive zip = ZipFile.OpenRead(fileName))
                {
                    ZipArchiveEntry entry = zip.GetEntry("xl/workbook.xml");
                    XmlDocument doc = new XmlDocument();
                    using (Stream s = entry.Open()) doc.Load(s);
                    foreach (XmlElement sheet in doc.GetElementsByTagName("sheet"))
                        _sheets.Add(new WorksheetClass(sheet.GetAttribute("name")));
                }
            }
        }

        public string Name { get { return Path.GetFileName(FullName); } }
        public string FullName { get; private set; }
        public Sheets Sheets { get { return _sheets; } }
        public void Save() { }
        public void Close([Optional] object SaveChanges, [Optional] object Filename, [Optional] object RouteWorkbook) { _owner.Remove(this); }
        /// <summary>The stand-in has no auto macros to run.</summary>
        public void RunAutoMacros(XlRunAutoMacro Which) { }
    }

    public class Sheets : IEnumerable
    {
        private readonly List<Worksheet> _sheets = new List<Worksheet>();
        public int Count { get { return _sheets.Count; } }
        public IEnumerator GetEnumerator() { return _sheets.GetEnumerator(); }
        internal void Add(Worksheet sheet) { _sheets.Add(sheet); }
    }

    public interface _Worksheet
    {
        string Name { get; set; }
    }

    public interface Worksheet : _Worksheet
    {
    }

    public class WorksheetClass : Worksheet
    {
        internal WorksheetClass(string name) { Name = name; }
        public string Name { get; set; }
    }
}
