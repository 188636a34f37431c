/*
 * Keeps a workbook's worksheets in the order they are added, so a sheet can be found by position
 * or by name.
 */
using System.Collections.Generic;

namespace Agora.Common.XLSharp
{
    public class XLWorksheets
    {
        private List<int> _sheetMappings = new List<int>();
        private List<XLWorksheet> _worksheets = new List<XLWorksheet>();

        internal XLWorksheets()
        {
        }

        internal void Initalize()
        {
        }

        /// <summary>
        /// A separate integer list exposed only inside the assembly; it is not read or written by
        /// any member shown here.
        /// </summary>
        internal List<int> SheetMappings { get { return _sheetMappings; } }

        public void Add(XLWorksheet sheet)
        {
            _worksheets.Add(sheet);
        }
        public int Count { get { return _worksheets.Count; } }
        /// <summary>
        /// Positional lookup; an index outside 0 to Count - 1 throws ArgumentOutOfRangeException
        /// from the list.
        /// </summary>
        public XLWorksheet this[int index] { get { return _worksheets[index]; } }

        /// <summary>
        /// Linear, case-sensitive ordinal search that returns the first sheet with a matching name,
        /// or null when none matches.
        /// </summary>
        public XLWorksheet this[string name]
        {
            get
            {
                for (int i = 0; i < _worksheets.Count; i++)
                {
                    if (_worksheets[i].Name == name) return _worksheets[i];
                }
                return null;
            }
        }
    }
}
