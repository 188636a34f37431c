// Stand-in for the Office shared library's COM add-in list and document properties
// (Microsoft.Office.Core). Office is not rebuilt: the host that plays Office's part fills the list.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Microsoft.Office.Core
{
    public interface COMAddIn
    {
        string ProgId { get; }
        string Description { get; set; }
        /// <summary>Whether the add-in is loaded.</summary>
        bool Connect { get; set; }
    }

    public class COMAddInClass : COMAddIn
    {
        public COMAddInClass(string progId) { ProgId = progId; Description = progId; }
        public string ProgId { get; private set; }
        public string Description { get; set; }
        /// <summary>
        /// Setting Connect here only stores the flag; in Office, setting it loads or unloads the
        /// add-in.
        /// </summary>
        public bool Connect { get; set; }
    }

    /// <summary>The COM add-ins registered with the host.</summary>
    public class COMAddIns : IEnumerable
    {
        private readonly List<COMAddIn> _Items = new List<COMAddIn>();
        public int Count { get { return _Items.Count; } }
        /// <summary>
        /// Office's COMAddIns has no Add, and its Item finds an add-in by ProgId or index; this
        /// stub has no Item, so add-ins are reached only by enumerating the list.
        /// </summary>
        public void Add(COMAddIn item) { _Items.Add(item); }
        public IEnumerator GetEnumerator() { return _Items.GetEnumerator(); }
    }

    public enum MsoDocProperties { msoPropertyTypeNumber = 1, msoPropertyTypeBoolean = 2, msoPropertyTypeDate = 3, msoPropertyTypeString = 4, msoPropertyTypeFloat = 5 }

    public class DocumentProperty
    {
        private readonly DocumentProperties _Owner;
        internal DocumentProperty(DocumentProperties owner, string name, MsoDocProperties type, object value) { _Owner = owner; Name = name; Type = type; Value = value; }
        public string Name { get; private set; }
        public MsoDocProperties Type { get; private set; }
        public object Value { get; set; }
        public void Delete() { _Owner.Remove(this); }
    }

    /// <summary>A document's custom properties, found by name (or 1-based index).</summary>
    public class DocumentProperties : IEnumerable
    {
        private readonly List<DocumentProperty> _Items = new List<DocumentProperty>();
        public int Count { get { return _Items.Count; } }

        public DocumentProperty this[object index]
        {
            get
            {
                if (index is int) return _Items[(int)index - 1];
                var Found = _Items.Find(p => string.Equals(p.Name, Convert.ToString(index), StringComparison.OrdinalIgnoreCase));
                if (Found == null) throw new ArgumentException("Invalid procedure call or argument: " + index);
                return Found;
            }
        }

        public DocumentProperty Add(string Name, bool LinkToContent, object Type = null, object Value = null, object LinkSource = null)
        {
            if (_Items.Exists(p => string.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase)))
                throw new ArgumentException("A property named " + Name + " exists already.");
            var Item = new DocumentProperty(this, Name, Type == null ? MsoDocProperties.msoPropertyTypeString : (MsoDocProperties)Convert.ToInt32(Type), Value);
            _Items.Add(Item);
            return Item;
        }

        internal void Remove(DocumentProperty item) { _Items.Remove(item); }
        public IEnumerator GetEnumerator() { return _Items.GetEnumerator(); }
    }
}
