/*
 * Holds the extended-property history of one parent data object for one version, as a dictionary
 * keyed by column name whose values are PropertyHistory objects built from a column name and the
 * text of that column's cell. Init stores the version and parent, then fills the collection only
 * while it is empty, by querying m_Root.Data.SelectExtendedPropertyHistory with the parent's
 * object type, its upper-cased identification and the version. Once the collection is filled, a
 * later Init only updates m_Version and m_Parent and does not reload. Lookups walk the underlying
 * hashtable through the nested enumerator, which unwraps each DictionaryEntry value. Public
 * methods rethrow failures as COMTreeException.
 */
using System;
using System.Collections;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo
{
    /// <summary>The property history collection object
    /// </summary>
    ///
    [Guid("9B6D846B-BD15-499f-A2AA-1222D23CA9C5")]
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("The property history collection object")]
    public sealed class PropertiesHistory : System.Collections.DictionaryBase
    {
        /// <summary>
        /// Points at this instance typed as IDictionary, so Add and Contains go through
        /// DictionaryBase's IDictionary implementation into its inner hashtable; adding a key that
        /// is already present throws ArgumentException.
        /// </summary>
        private System.Collections.IDictionary m_diction;
        private Root m_Root;
        /// <summary>
        /// Set only by Init, and only from a non-null argument; GetMembers dereferences it, so a
        /// first Init with a null parent fails and the failure surfaces as a COMTreeException.
        /// </summary>
        private DataObjectBase m_Parent;
        /// <summary>
        /// Passed to the history query, selecting which stored version the single row describes.
        /// </summary>
        private int m_Version;

        internal PropertiesHistory(Root root)
        {
            m_diction = this;
            m_Root = root;
        }

        /// <summary>Tests if the member with the string/Key is contained in this collection.
        /// </summary>
        ///
        [DispId(300000)]
        [Description("Tests if the member with the string/Key is contained in this collection.")]
        public bool Contains(string key)
        {
            // Hashtable lookup on the exact column name, case-sensitive unlike ItemByName; a null
            // key makes the hashtable throw ArgumentNullException.
            return m_diction.Contains(key);
        }

        /// <summary>This method is empty and does nothing. It prevents the base
        /// DictionaryBase.Clear() from being executed.
        /// </summary>
        ///
        [DispId(300001)]
        [Description("This method is empty and does nothing. It prevents the base DictionaryBase.Clear() from being executed.")]
        public void Clear()
        {
            // do nothing to prevent execution of DictionaryBase.Clear()
        }

        /// <summary>Init the collection with the object related to the parent only
        /// </summary>
        ///
        [DispId(300002)]
        [Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent, int Version)
        {
            try
            {
                // The version is overwritten on every call, but it only affects a query that is
                // actually run, which happens while the collection is still empty.
                m_Version = Version;
                if (Parent != null)
                    m_Parent = Parent;
                InitializeCollection();
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        private bool InitializeCollection()
        {
            // An empty collection is the only trigger for loading, so a table that returned no
            // rows causes a new query on the next Init.
            if (this.Count == 0)
            {
                GetMembers();
                return true;
            }
            else
                return false;
        }

        private void GetMembers()
        {
            try
            {
                // The identification GUID is passed as upper-case text, for example "0A1B2C3D-..."
                // rather than the lower-case default of Guid.ToString().
                System.Data.DataTable dt = m_Root.Data.SelectExtendedPropertyHistory(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper(), m_Version);
                // A null table or one without rows leaves the collection empty; only the first row
                // is read, even when more are returned.
                if (dt != null && dt.Rows.Count > 0)
                {
                    // Each column becomes one member: columns "Color" and "Size" with cells "red"
                    // and DBNull give members "Color"="red" and "Size"="", because
                    // DBNull.ToString() returns an empty string.
                    for (int i = 0; i < dt.Columns.Count; i++)
                    {
                        PropertyHistory member = CreateMember(dt.Columns[i].ColumnName, dt.Rows[0][i].ToString());
                        if (member != null)
                            AddMemberToCollection(member);
                    }
                }
            }
            catch (AlnoLix.Tools.DWCoreDatabaseException dex)
            {
                // A DWCoreDatabaseException of type DateFormatNotSupported is swallowed, leaving
                // the collection with whatever was added before it was thrown; every other
                // database error propagates.
                if (dex.ErrorType != AlnoLix.Tools.DWCoreDatabaseExceptionType.DateFormatNotSupported)
                    throw dex;
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }

        internal void AddMemberToCollection(PropertyHistory Obj)
        {
            m_diction.Add(Obj.PropertyName, Obj);
        }

        /// <summary>The enumerator class of the PropertyHistory in a PropertiesHistory collection.
        /// </summary>
        ///
        public class PropertiesHistoryEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public PropertiesHistoryEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public PropertyHistory Current
            {
                get
                {
                    object curr = baseEnumerator.Current;
                    // Enumerating a DictionaryBase yields DictionaryEntry pairs, so the
                    // PropertyHistory value has to be taken out of the entry before it is cast.
                    return (PropertyHistory)((System.Collections.DictionaryEntry)curr).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }

        }

        private PropertiesHistoryEnumerator GetEnumerator()
        {
            // The order comes from the inner hashtable, which does not keep insertion order, so
            // positions do not follow the column order of the query.
            return new PropertiesHistoryEnumerator(base.GetEnumerator());
        }

        /// <summary>Returns a PropertyHistory by numeric Version.
        /// Returns null if no UserHistory with the given index was found.
        /// </summary>
        ///
        [DispId(300003)]
        [Description("Returns a PropertyHistory by numeric Version. Returns null if no UserHistory with the given index was found.")]
        public PropertyHistory Item(int Index)
        {
            try
            {
                // The counter starts at -1 so that the first element has position 0; Index 2
                // returns the third enumerated member, and a negative index or one at or past
                // Count returns null after a full scan.
                int i = -1;
                PropertyHistory member = null;
                PropertiesHistoryEnumerator Enum = GetEnumerator();
                while (Enum.MoveNext())
                {
                    i++;
                    member = Enum.Current;
                    if (i == Index)
                        return member;
                }
                return null;
            }
            catch (System.Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>Returns a PropertyHistory by name (timestamp).
        /// Returns null if no PropertyHistory with the correct property
        /// name was found.
        /// </summary>
        ///
        [DispId(300004)]
        [Description("Returns a PropertyHistory by name (timestamp). Returns null if no PropertyHistory with the correct property name was found.")]
        public PropertyHistory ItemByName(string PropertyName)
        {
            try
            {
                // A null name returns null instead of throwing from the ToUpper call further down.
                if (PropertyName == null)
                    return null;
                PropertyHistory member = null;
                PropertiesHistoryEnumerator Enum = GetEnumerator();
                while (Enum.MoveNext())
                {
                    member = Enum.Current;
                    // Names are compared after upper-casing both sides, so "color" finds "Color";
                    // ToUpper uses the current culture.
                    if (member != null)
                        if (member.PropertyName.ToUpper().Equals(PropertyName.ToUpper()))
                            return member;
                }
                return null;
            }
            catch (System.Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        internal PropertyHistory CreateMember(string ColumnName, string Value)
        {
            return new PropertyHistory(ColumnName, Value);
        }
    }
}
