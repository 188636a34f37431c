// Stand-in for more of Excel's object model (Microsoft.Office.Interop.Excel): cells with their
// values and comments, the add-in lists and the window state. Excel itself is not rebuilt: the
// host that plays Excel's part fills AddIns and COMAddIns.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public interface Range
    {
        object Value { get; set; }
        Comment Comment { get; }
        Range EntireColumn { get; }
        Range this[object Index] { get; }
        Comment AddComment([Optional] object Text);
        void Clear();
        void ClearComments();
        void AutoFit();
    }

    public class RangeClass : Range
    {
        private readonly WorksheetClass _sheet;
        private readonly string _address;
        internal RangeClass(WorksheetClass sheet, string address) { _sheet = sheet; _address = address; }
        public object Value { get; set; }
        public Comment Comment { get; private set; }
        /// <summary>
        /// EntireColumn gives this same range in this stub, unlike Excel, which gives the whole
        /// columns that hold the range.
        /// </summary>
        public Range EntireColumn { get { return this; } }
        public Range this[object Index] { get { return _sheet.Range(Index); } }
        public Comment AddComment([Optional] object Text)
        {
            if (Comment != null) throw new COMException("The cell has a comment already.", unchecked((int)0x800A03EC));
            Comment = new Comment();
            if (Text != null && !(Text is Missing)) Comment.Text(Convert.ToString(Text));
            return Comment;
        }
        public void Clear() { Value = null; Comment = null; }
        public void ClearComments() { Comment = null; }
        /// <summary>The stand-in lays out no columns.</summary>
        public void AutoFit() { }
    }

    /// <summary>A sheet's columns, addressed as "A:A".</summary>
    internal class ColumnsRange : RangeClass
    {
        internal ColumnsRange(WorksheetClass sheet) : base(sheet, "") { }
    }

    public class Comment
    {
        private string _text = "";
        public bool Visible { get; set; }
        public Shape Shape { get; } = new Shape();
        /// <summary>
        /// Start and Overwrite are ignored in this stub: given text always replaces the whole
        /// comment, while Excel can insert it at Start.
        /// </summary>
        public string Text([Optional] object Text, [Optional] object Start, [Optional] object Overwrite)
        {
            if (Text != null && !(Text is Missing)) _text = Convert.ToString(Text);
            return _text;
        }
    }

    public class Shape { public TextFrame TextFrame { get; } = new TextFrame(); }
    public class TextFrame { public bool AutoSize { get; set; } }

    public interface Window { }
    public interface PivotTable { }
    public interface Hyperlink { }

    public interface AddIn
    {
        string Name { get; }
        string FullName { get; }
        bool Installed { get; set; }
    }

    public class AddInClass : AddIn
    {
        public AddInClass(string fullName) { FullName = fullName; }
        public string Name { get { return System.IO.Path.GetFileName(FullName); } }
        public string FullName { get; private set; }
        /// <summary>
        /// Setting Installed only stores the flag in this stub; in Excel it loads or unloads the
        /// add-in.
        /// </summary>
        public bool Installed { get; set; }
    }

    /// <summary>The Excel add-ins (.xla) known to the host, by 1-based position or name.</summary>
    public class AddIns : IEnumerable
    {
        private readonly List<AddIn> _items = new List<AddIn>();
        public int Count { get { return _items.Count; } }
        public AddIn this[object Index]
        {
            get
            {
                if (Index is string) return _items.Find(a => string.Equals(a.Name, (string)Index, StringComparison.OrdinalIgnoreCase));
                return _items[Convert.ToInt32(Index) - 1];
            }
        }
        public AddIn Add(string Filename, [Optional] object CopyFile) { var item = new AddInClass(Filename); _items.Add(item); return item; }
        public IEnumerator GetEnumerator() { return _items.GetEnumerator(); }
    }

    public partial interface _Application
    {
        Workbook ActiveWorkbook { get; }
        AddIns AddIns { get; }
        Microsoft.Office.Core.COMAddIns COMAddIns { get; }
        string Version { get; }
        XlWindowState WindowState { get; set; }
    }

    public partial class ApplicationClass
    {
        public Workbook ActiveWorkbook { get { return Workbooks.Active; } }
        public AddIns AddIns { get; } = new AddIns();
        public Microsoft.Office.Core.COMAddIns COMAddIns { get; } = new Microsoft.Office.Core.COMAddIns();
        /// <summary>The version of Excel the stand-in plays.</summary>
        public string Version { get; set; } = "16.0";
        public XlWindowState WindowState { get; set; } = XlWindowState.xlNormal;
    }
}
