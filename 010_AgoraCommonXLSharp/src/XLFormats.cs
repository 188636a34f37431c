/*
 * Resolves a number-format index to its format string. Formats the file defines are stored by
 * index, and any other index falls back to a fixed table of built-in formats and then to General.
 */
using System.Collections.Generic;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// A number format of the workbook.
    /// </summary>
    public class XLFormat
    {
        private int _index;
        private string _formatString;

        internal XLFormat(int index, string formatString)
        {
            _index = index;
            _formatString = formatString;
        }

        public int FormatIndex { get { return _index; } }
        public string FormatString { get { return _formatString; } }
    }

    /// <summary>
    /// The number formats by index. Excel does not store its built-in formats (below 164) in the
    /// file, so those come from the standard table unless the file redefines them.
    /// </summary>
    public class XLFormats
    {
        /// <summary>
        /// Indexes 23 to 36 and everything above 49 are absent, so they resolve to General unless
        /// the file defines them.
        /// </summary>
        private static readonly Dictionary<int, string> BuiltIn = new Dictionary<int, string>
        {
            { 0, "General" }, { 1, "0" }, { 2, "0.00" }, { 3, "#,##0" }, { 4, "#,##0.00" },
            { 5, "\"$\"#,##0_);(\"$\"#,##0)" }, { 6, "\"$\"#,##0_);[Red](\"$\"#,##0)" },
            { 7, "\"$\"#,##0.00_);(\"$\"#,##0.00)" }, { 8, "\"$\"#,##0.00_);[Red](\"$\"#,##0.00)" },
            { 9, "0%" }, { 10, "0.00%" }, { 11, "0.00E+00" }, { 12, "# ?/?" }, { 13, "# ??/??" },
            { 14, "m/d/yyyy" }, { 15, "d-mmm-yy" }, { 16, "d-mmm" }, { 17, "mmm-yy" },
            { 18, "h:mm AM/PM" }, { 19, "h:mm:ss AM/PM" }, { 20, "h:mm" }, { 21, "h:mm:ss" },
            { 22, "m/d/yyyy h:mm" }, { 37, "#,##0_);(#,##0)" }, { 38, "#,##0_);[Red](#,##0)" },
            { 39, "#,##0.00_);(#,##0.00)" }, { 40, "#,##0.00_);[Red](#,##0.00)" },
            { 41, "_(* #,##0_);_(* (#,##0);_(* \"-\"_);_(@_)" },
            { 42, "_(\"$\"* #,##0_);_(\"$\"* (#,##0);_(\"$\"* \"-\"_);_(@_)" },
            { 43, "_(* #,##0.00_);_(* (#,##0.00);_(* \"-\"??_);_(@_)" },
            { 44, "_(\"$\"* #,##0.00_);_(\"$\"* (#,##0.00);_(\"$\"* \"-\"??_);_(@_)" },
            { 45, "mm:ss" }, { 46, "[h]:mm:ss" }, { 47, "mm:ss.0" }, { 48, "##0.0E+0" }, { 49, "@" }
        };

        /// <summary>
        /// Holds only the formats the file supplies; the built-in table is never copied in.
        /// </summary>
        private Dictionary<int, XLFormat> _formats = new Dictionary<int, XLFormat>();

        internal XLFormats()
        {
        }

        internal void Add(int index, string formatString)
        {
            // Assigning through the indexer lets a later record with the same index replace an
            // earlier one, and a file format at a built-in index wins over the table.
            _formats[index] = new XLFormat(index, formatString);
        }

        /// <summary>An index neither the file nor the standard table knows gives General.</summary>
        public XLFormat this[int index]
        {
            get
            {
                XLFormat format;
                // Lookup order is file, then table, then General: with no file entries, 14 gives
                // "m/d/yyyy" and 30 gives "General".
                if (_formats.TryGetValue(index, out format)) return format;
                string builtIn;
                // Each fallback builds a new XLFormat on every call, so two reads of the same
                // missing index give equal strings but different objects.
                return new XLFormat(index, BuiltIn.TryGetValue(index, out builtIn) ? builtIn : "General");
            }
        }
    }
}
