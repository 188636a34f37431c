// Stand-in for Excel's workbook objects (Microsoft.Office.Interop.Excel: Application.Workbooks,
// Workbooks, Workbook, Sheets, Worksheet) and the Application members that drive them. Excel
// itself is not rebuilt: Open reads the worksheet names of an .xlsx file (an .xls file opens with
// no worksheets listed; an add-in's .xla brings the macros of its stand-in, see Application.cs),
// Save and Close keep the file as it is, and Office dialogs are not available here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Runtime.InteropServices;
using System.Linq;
using System.Reflection;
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
        private readonly Workbooks _workbooks;

        public Workbooks Workbooks { get { return _workbooks; } }
        public bool DisplayAlerts { get; set; } = true;
        public bool AlertBeforeOverwriting { get; set; } = true;
        public bool Visible { get; set; }

        /// <summary>
        /// Quit only empties the workbook list in this stub, unlike Excel, which closes the
        /// application.
        /// </summary>
        public void Quit()
        {
            _workbooks.Clear();
        }

        /// <summary>
        /// This stub always throws here, where Excel returns a FileDialog object.
        /// </summary>
        public dynamic get_FileDialog(object fileDialogType)
        {
            throw new COMException("Office file dialogs are not available in this stand-in.");
        }
    }

    public class Workbooks : IEnumerable
    {
        private readonly List<Workbook> _books = new List<Workbook>();
        private readonly ApplicationClass _excel;

        internal Workbooks(ApplicationClass excel) { _excel = excel; }

        /// <summary>Opens a workbook file; a file that does not exist fails as it does in Excel.</summary>
        public Workbook Open(string Filename, [Optional] object UpdateLinks, [Optional] object ReadOnly, [Optional] object Format,
            [Optional] object Password, [Optional] object WriteResPassword, [Optional] object IgnoreReadOnlyRecommended,
            [Optional] object Origin, [Optional] object Delimiter, [Optional] object Editable, [Optional] object Notify,
            [Optional] object Converter, [Optional] object AddToMru, [Optional] object Local, [Optional] object CorruptLoad)
        {
            if (!File.Exists(Filename))
                throw new COMException("'" + Filename + "' could not be found.", unchecked((int)0x800A03EC));
            // ReadOnly, Password and the other options are ignored in this stub, and a file
            // already open is listed again, while Excel keeps one open workbook per name.
            Workbook book = new WorkbookClass(Filename, this);
            _books.Add(book);
            Active = book;
            _excel.LoadAddIn(book);
            return book;
        }

        private int _newCount;

        /// <summary>A new workbook: one empty sheet, or the sheets of the template file.</summary>
        public Workbook Add([Optional] object Template)
        {
            string template = Template as string;
            if (template != null && !File.Exists(template))
                throw new COMException("'" + template + "' could not be found.", unchecked((int)0x800A03EC));
            var book = new WorkbookClass(template, this, "Book" + (++_newCount));
            _books.Add(book);
            Active = book;
            return book;
        }

        /// <summary>The workbook opened, added or activated last.</summary>
        internal Workbook Active { get; set; }

        /// <summary>An open workbook by its file name (or its 1-based position).</summary>
        public Workbook this[object Index]
        {
            get
            {
                // A position out of range throws ArgumentOutOfRangeException here, not the
                // Subscript out of range COMException that Excel raises.
                if (Index is int) return _books[(int)Index - 1];
                foreach (Workbook b in _books)
                    if (string.Equals(b.Name, Index as string, StringComparison.OrdinalIgnoreCase)) return b;
                throw new COMException("Subscript out of range", unchecked((int)0x8002000B));
            }
        }

        public int Count { get { return _books.Count; } }

        public IEnumerator GetEnumerator() { return _books.GetEnumerator(); }

        internal void Remove(Workbook book) { _books.Remove(book); if (Active == book) Active = _books.Count > 0 ? _books[_books.Count - 1] : null; }

        internal void Clear() { _books.Clear(); }
    }

    public enum XlSaveAsAccessMode { xlExclusive = 3, xlNoChange = 1, xlShared = 2 }
    public enum XlSheetVisibility { xlSheetHidden = 0, xlSheetVeryHidden = 2, xlSheetVisible = -1 }
    public enum XlWindowState { xlMaximized = -4137, xlMinimized = -4140, xlNormal = -4143 }

    public interface _Workbook
    {
        string Name { get; }
        string FullName { get; }
        Sheets Sheets { get; }
        Sheets Worksheets { get; }
        object ActiveSheet { get; }
        bool Saved { get; set; }
        bool HasPassword { get; }
        object CustomDocumentProperties { get; }
        void Activate();
        void SaveAs([Optional] object Filename, [Optional] object FileFormat, [Optional] object Password, [Optional] object WriteResPassword,
            [Optional] object ReadOnlyRecommended, [Optional] object CreateBackup, [Optional] object AccessMode,
            [Optional] object ConflictResolution, [Optional] object AddToMru, [Optional] object TextCodepage, [Optional] object TextVisualLayout, [Optional] object Local);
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

        /// <summary>A new workbook (from a template file or empty, with one sheet), not yet saved.</summary>
        internal WorkbookClass(string templateName, Workbooks owner, string name)
        {
            _owner = owner; _sheets.Book = this;
            FullName = name;
            if (templateName != null) ReadSheetNames(templateName);
            if (_sheets.Count == 0) _sheets.Add(new WorksheetClass("Sheet1"));
        }

        internal WorkbookClass(string fileName, Workbooks owner)
        {
            FullName = Path.GetFullPath(fileName);
            _owner = owner; _sheets.Book = this;
            ReadSheetNames(fileName);
            Saved = true;
        }

        private void ReadSheetNames(string fileName)
        {
            if (string.Equals(Path.GetExtension(fileName), ".xlsx", StringComparison.OrdinalIgnoreCase))
            {
                using (ZipArchive zip = ZipFile.OpenRead(fileName))
                {
                    ZipArchiveEntry entry = zip.GetEntry("xl/workbook.xml");
                    XmlDocument doc = new XmlDocument();
                    using (Stream s = entry.Open()) doc.Load(s);
                    // The sheets' state attribute is not read, so hidden sheets are visible here,
                    // unlike in Excel.
                    foreach (XmlElement sheet in doc.GetElementsByTagName("sheet"))
                        _sheets.Add(new WorksheetClass(sheet.GetAttribute("name")));
                }
            }
        }

        /// <summary>The file name, also of a Windows path (backslashes) as the program writes them.</summary>
        public string Name { get { return Path.GetFileName(FullName.Replace('\\', '/')); } }
        public string FullName { get; private set; }
        public Sheets Sheets { get { return _sheets; } }
        public Sheets Worksheets { get { return _sheets; } }
        public bool Saved { get; set; }
        /// <summary>The stand-in opens no password-protected workbooks.</summary>
        public bool HasPassword { get { return false; } }
        private readonly Microsoft.Office.Core.DocumentProperties _properties = new Microsoft.Office.Core.DocumentProperties();
        public object CustomDocumentProperties { get { return _properties; } }
        private Worksheet _activeSheet;
        public object ActiveSheet { get { return _activeSheet ?? (_sheets.Count > 0 ? _sheets[1] : null); } }
        internal void ActivateSheet(Worksheet sheet) { _activeSheet = sheet; }
        public void Activate() { _owner.Active = this; }

        /// <summary>Writes the workbook as an .xlsx file of its sheets (names only) and takes that name.</summary>
        public void SaveAs([Optional] object Filename, [Optional] object FileFormat, [Optional] object Password, [Optional] object WriteResPassword,
            [Optional] object ReadOnlyRecommended, [Optional] object CreateBackup, [Optional] object AccessMode,
            [Optional] object ConflictResolution, [Optional] object AddToMru, [Optional] object TextCodepage, [Optional] object TextVisualLayout, [Optional] object Local)
        {
            string target = Path.GetFullPath(Convert.ToString(Filename));
            // An existing file is replaced without the prompt Excel shows when DisplayAlerts is
            // on; FileFormat, Password and the other options are ignored.
            if (File.Exists(target)) File.Delete(target);
            using (ZipArchive zip = ZipFile.Open(target, ZipArchiveMode.Create))
            {
                Write(zip, "[Content_Types].xml", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><Types xmlns=\"http://schemas.openxmlformats.org/package/2006/content-types\"><Default Extension=\"rels\" ContentType=\"application/vnd.openxmlformats-package.relationships+xml\"/><Default Extension=\"xml\" ContentType=\"application/xml\"/><Override PartName=\"/xl/workbook.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml\"/>"
                    + string.Concat(System.Linq.Enumerable.Range(1, _sheets.Count).Select(i => "<Override PartName=\"/xl/worksheets/sheet" + i + ".xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml\"/>")) + "</Types>");
                Write(zip, "_rels/.rels", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\"><Relationship Id=\"rId1\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument\" Target=\"xl/workbook.xml\"/></Relationships>");
                var sheets = new System.Text.StringBuilder();
                var rels = new System.Text.StringBuilder();
                for (int i = 1; i <= _sheets.Count; i++)
                {
                    sheets.Append("<sheet name=\"" + System.Security.SecurityElement.Escape(_sheets[i].Name) + "\" sheetId=\"" + i + "\" r:id=\"rId" + i + "\"/>");
                    rels.Append("<Relationship Id=\"rId" + i + "\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet\" Target=\"worksheets/sheet" + i + ".xml\"/>");
                    Write(zip, "xl/worksheets/sheet" + i + ".xml", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><worksheet xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\"><sheetData/></worksheet>");
                }
                Write(zip, "xl/workbook.xml", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><workbook xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\" xmlns:r=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships\"><sheets>" + sheets + "</sheets></workbook>");
                Write(zip, "xl/_rels/workbook.xml.rels", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\">" + rels + "</Relationships>");
            }
            FullName = target;
            Saved = true;
        }

        private static void Write(ZipArchive zip, string name, string text)
        {
            using (var w = new StreamWriter(zip.CreateEntry(name).Open())) w.Write(text);
        }
        /// <summary>
        /// Save writes nothing in this stub, unlike Excel, which writes the workbook to its file.
        /// </summary>
        public void Save() { }
        /// <summary>
        /// SaveChanges and Filename are ignored in this stub; Excel saves the workbook first when
        /// SaveChanges is true.
        /// </summary>
        public void Close([Optional] object SaveChanges, [Optional] object Filename, [Optional] object RouteWorkbook) { _owner.Remove(this); }
        /// <summary>The stand-in has no auto macros to run.</summary>
        public void RunAutoMacros(XlRunAutoMacro Which) { }
    }

    public class Sheets : IEnumerable
    {
        private readonly List<Worksheet> _sheets = new List<Worksheet>();
        public int Count { get { return _sheets.Count; } }
        public IEnumerator GetEnumerator() { return _sheets.GetEnumerator(); }
        /// <summary>A sheet by its 1-based position or its name.</summary>
        public Worksheet this[object Index]
        {
            get
            {
                // A name that is not found gives null in this stub, unlike Excel, which throws
                // Subscript out of range.
                if (Index is string) return _sheets.Find(w => string.Equals(w.Name, (string)Index, StringComparison.OrdinalIgnoreCase));
                return _sheets[Convert.ToInt32(Index) - 1];
            }
        }
        internal void Add(Worksheet sheet)
        {
            _sheets.Add(sheet);
            var added = sheet as WorksheetClass;
            if (added != null) { added.Parent = this; added.CodeName = "Sheet" + _sheets.Count; }
        }
        internal WorkbookClass Book;
    }

    public interface _Worksheet
    {
        string Name { get; set; }
        string CodeName { get; }
        XlSheetVisibility Visible { get; set; }
        Range Columns { get; }
        Range Range(object Cell1, [Optional] object Cell2);
        void Activate();
    }

    public interface Worksheet : _Worksheet
    {
    }

    public class WorksheetClass : Worksheet
    {
        internal WorksheetClass(string name) { Name = name; }
        public string Name { get; set; }
        public string CodeName { get; internal set; }
        public XlSheetVisibility Visible { get; set; } = XlSheetVisibility.xlSheetVisible;
        internal Sheets Parent;
        private readonly Dictionary<string, RangeClass> _ranges = new Dictionary<string, RangeClass>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The cells at an address (A1 style); the same address gives the same cells.</summary>
        public Range Range(object Cell1, [Optional] object Cell2)
        {
            string address = Convert.ToString(Cell1) + (Cell2 == null || Cell2 is Missing ? "" : ":" + Convert.ToString(Cell2));
            RangeClass range;
            // Addresses are keyed as text without case, so "A1" and "$A$1" are different cells
            // here, though they are the same cell in Excel.
            if (!_ranges.TryGetValue(address, out range)) { range = new RangeClass(this, address); _ranges[address] = range; }
            return range;
        }

        /// <summary>
        /// Each call gives a new empty range here, so values set on it are not kept, unlike Excel's
        /// Columns, which are the sheet's own cells.
        /// </summary>
        public Range Columns { get { return new ColumnsRange(this); } }

        public void Activate() { if (Parent != null && Parent.Book != null) Parent.Book.ActivateSheet(this); }
    }
}
