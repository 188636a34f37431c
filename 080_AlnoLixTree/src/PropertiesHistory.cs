/*
 * Holds the extended-property history of one data object at one version, as a dictionary of
 * PropertyHistory entries keyed by property name. Init stores the parent object and the version.
 * It then loads data only while the collection is empty, so later Init calls never reload or
 * replace entries. Loading reads the first row from Root.Data.SelectExtendedPropertyHistory and
 * turns each column into an entry. A not-found error from the database leaves the collection
 * empty. Lookups go by position or by name, through a typed enumerator over the base dictionary
 * entries.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
    public sealed class PropertiesHistory:DictionaryBase
    {
        /// <summary>
        /// The same object seen through its IDictionary interface, so Add and Contains reach the
        /// inner hashtable of DictionaryBase.
        /// </summary>
        private IDictionary m_diction;

        private Root m_Root;
        private DataObjectBase m_Parent;
        private int m_Version;
        
        internal PropertiesHistory(Root root)
        {
            m_diction = this;
            m_Root = root;
        }

        /// <summary>
        /// Exact, case-sensitive key test, unlike the name indexer below, which ignores case.
        /// </summary>
        public bool Contains(string key)
        {
            return m_diction.Contains(key);
        }

        public void Clear()
        {
        }

        public void Init(DataObjectBase Parent, int Version)
        {
            m_Version = Version;
            // A null Parent keeps the parent stored earlier, which GetMembers needs for the object
            // type and identification.
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }

        private bool InitializeCollection()
        {
            if (this.Count == 0)
            {
                this.GetMembers();
                return true;
            }
            return false;
        }

        private void GetMembers()
        {
            try
            {
                DataTable dt;
                // The identification is passed as an upper-case GUID string. Only row 0 is read:
                // each column name becomes a property name and its cell text becomes the value,
                // and a DBNull cell gives an empty string through ToString.
                dt = m_Root.Data.SelectExtendedPropertyHistory(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper(), m_Version);
                if (dt != null && dt.Rows.Count > 0)
                {
                    for (int i = 0; i < dt.Columns.Count; i++)
                    {
                        PropertyHistory temp = CreateMember(dt.Columns[i].ColumnName, dt.Rows[0][i].ToString());
                        if (temp != null)
                            AddMemberToCollection(temp);
                    }
                }
            }
            catch (DWCoreDatabaseException exc)
            {
                // A missing history is not treated as an error here, and the collection simply
                // stays empty; any other database error type is rethrown.
                if (exc.ErrorType != DWCoreDatabaseExceptionType.ExtendedPropertyHistoryNotFoundException)
                    throw exc;
            }
            catch (System.Exception exc)
            {
                throw exc;
            }
        }

        internal void AddMemberToCollection(PropertyHistory Obj)
        {
            // Entries are keyed by PropertyName, and adding a name that is already present throws,
            // as it does for any Hashtable-backed DictionaryBase.
            m_diction.Add(Obj.PropertyName, Obj);
        }
        /// <summary>
        /// Walks linearly to the Index-th entry in hashtable enumeration order, not column order; a
        /// negative or too large index returns null.
        /// </summary>
        public PropertyHistory this[int Index]
        {
            get
            {
                int i = -1;
                PropertyHistory current = null;
                PropertiesHistoryEnumerator enumerator = this.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    i++;
                    current = enumerator.Current;
                    if (i == Index)
                    {
                        return current;
                    }
                }
                return null;
            }
        }

        private PropertiesHistoryEnumerator GetEnumerator()
        {
            return new PropertiesHistoryEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Matches without regard to case by comparing upper-cased names, e.g. "status" finds an
        /// entry stored as "Status"; a null or unknown name returns null.
        /// </summary>
        public PropertyHistory this[string PropertyName]
        {
            get
            {
                if (PropertyName == null)
                    return null;
                PropertyHistory theProp = null;
                PropertiesHistoryEnumerator enumerator = this.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    theProp = enumerator.Current;
                    if (theProp != null && theProp.PropertyName.ToUpper().Equals(PropertyName.ToUpper()))
                        return theProp;
                }
                return null;
            }
        }
        internal PropertyHistory CreateMember(string ColumnName, string Value)
        {
            return new PropertyHistory(ColumnName, Value);
        }

        public class PropertiesHistoryEnumerator
        {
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
                    object obj = baseEnumerator.Current;
                    // Each base item is a DictionaryEntry whose Value is the PropertyHistory
                    // stored by AddMemberToCollection.
                    return (PropertyHistory)((DictionaryEntry)obj).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }

            private System.Collections.IEnumerator baseEnumerator;
        }
    }
}
