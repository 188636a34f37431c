/*
 * Builds and holds the history records of one parent object, keyed by stamp version in the hash
 * table behind DictionaryBase. Init stores the root and parent. Only while the collection is
 * empty, it loads the history ids for the parent's type and upper-case id from the root's data
 * layer and turns each row into a ReportingReportUserSettingHistory through the factory. The
 * lookups by position, by stamp time and by version each walk the typed enumerator from the start.
 */
using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
    /// <summary>
    /// History Collection for the Referenced Object
    /// </summary>
    public class ReportingReportUserSettingHistories : System.Collections.DictionaryBase
    {
         /// <summary>
         /// m_diction is this instance viewed as IDictionary, so additions go into the
         /// DictionaryBase storage and appear in Count and in the enumerator.
         /// </summary>
         private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
        internal ReportingReportUserSettingHistories()
        {
            m_diction = this;
        }
        /// <summary>
        /// Key: StampVersion
        /// Value: History Object
        /// </summary>
        public bool Contains(long key)
        {
            // Keys are int stamp versions, so a long key is looked up as the matching int key.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        /// <summary>
        /// Empty function so DictionaryBase Clear cannot be called.
        /// </summary>
        public new void Clear()
        {
        }
        /// <summary>
        /// Initializes the internal properties and calls GetMembers()
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
            {
                // A null Parent keeps the parent from an earlier Init. GetMembers calls methods on
                // m_Parent, so if no Init has supplied a parent, loading throws a
                // NullReferenceException.
                m_Parent = Parent;
            }
            InitializeCollection();
        }
        /// <summary>
        /// Do not use. Just for internal use.
        /// </summary>
        protected virtual bool InitializeCollection()
        {
            // Loading happens only while Count is 0, so a second Init neither reloads nor
            // duplicates entries. The return value tells whether a load was attempted.
            if (Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }

        private void GetMembers()
        {
            try
            {
                // The parent's object type and its id as an upper-case Guid string select the
                // history rows.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                ReportingReportUserSettingHistory oReportingReportUserSettingHistory;
                foreach (DataRow dr in dt.Rows)
                {
                    oReportingReportUserSettingHistory = CreateMember(dr);
                    // A null from CreateMember is skipped.
                    if (oReportingReportUserSettingHistory != null)
                    {
                        AddMemberToCollection(oReportingReportUserSettingHistory);
                    }
                }
            }
            catch (Exception e)
            {
                throw e;
            }

        }

        internal void AddMemberToCollection(ReportingReportUserSettingHistory Obj)
        {
            // Adding through IDictionary throws an ArgumentException when a second history has the
            // same StampVersion.
            m_diction.Add(Obj.StampVersion, Obj);
        }
        /// <summary>
        /// Indexer for this collection. (int)
        /// </summary>
        public ReportingReportUserSettingHistory this[int index]
        {
            get
            {
                // Positions count from 0 in the hash table's enumeration order, which is not
                // guaranteed to follow version order. An index outside the range returns null.
                int count = -1;
                ReportingReportUserSettingHistory oReportingReportUserSettingHistory = null;
                ReportingReportUserSettingHistoriesEnumerator eReportingReportUserSettingHistories = GetEnumerator();
                while (eReportingReportUserSettingHistories.MoveNext())
                {
                    count++;
                    oReportingReportUserSettingHistory = eReportingReportUserSettingHistories.Current;
                    if (count == index)
                    {
                        return oReportingReportUserSettingHistory;
                    }
                }

                return null;
            }
        }
        /// <summary>
        /// Enumerator Handling
        /// </summary>
        private ReportingReportUserSettingHistoriesEnumerator GetEnumerator()
        {
            // Wraps the base enumerator for the lookups in this class.
            return new ReportingReportUserSettingHistoriesEnumerator(base.GetEnumerator());
        }
        /// <summary>
        /// Indexer
        /// </summary>
        public ReportingReportUserSettingHistory this[System.DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }

        private ReportingReportUserSettingHistory TimeStamp(DateTime TimeStamp)
        {
            ReportingReportUserSettingHistory oReportingReportUserSettingHistory = null;
            ReportingReportUserSettingHistoriesEnumerator eReportingReportUserSettingHistories = GetEnumerator();
            while (eReportingReportUserSettingHistories.MoveNext())
            {
                oReportingReportUserSettingHistory = eReportingReportUserSettingHistories.Current;
                if (oReportingReportUserSettingHistory != null)
                {
                    // The first history whose StampTime equals the given value is returned. Null
                    // entries are skipped, and no match gives null.
                    if (oReportingReportUserSettingHistory.StampTime.Equals(TimeStamp))
                    {
                        return oReportingReportUserSettingHistory;
                    }
                }
            }

            return null;
        }

        public ReportingReportUserSettingHistory GetHistoryByVersion(int Version)
        {
            ReportingReportUserSettingHistory oReportingReportUserSettingHistory = null;
            ReportingReportUserSettingHistoriesEnumerator eReportingReportUserSettingHistories = GetEnumerator();
            while (eReportingReportUserSettingHistories.MoveNext())
            {
                oReportingReportUserSettingHistory = eReportingReportUserSettingHistories.Current;
                // A linear scan that compares StampVersion, the same value used as the dictionary
                // key. Null is returned when no version matches.
                if (oReportingReportUserSettingHistory.StampVersion == Version)
                {
                    return oReportingReportUserSettingHistory;
                }
            }
            return null;
        }
        /// <summary>
        /// For internal use
        /// </summary>
        protected internal ReportingReportUserSettingHistory CreateMember(DataRow dr)
        {
            // The factory receives the root and the parent, and RefreshStamp fills the new history
            // from the row. A null from the factory is passed back unchanged.
            ReportingReportUserSettingHistory oReportingReportUserSettingHistory = m_Root.Factory.CreateReportingReportUserSettingHistory(m_Root,m_Parent);
            if (oReportingReportUserSettingHistory != null)
            {
                oReportingReportUserSettingHistory.RefreshStamp(dr);
            }
            return oReportingReportUserSettingHistory;
        }

        public class ReportingReportUserSettingHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public ReportingReportUserSettingHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ReportingReportUserSettingHistory Current
            {
                get
                {
                    // The base enumerator's items are DictionaryEntry values; their Value is cast
                    // to the history type.
                    object current = baseEnumerator.Current;
                    DictionaryEntry de = (DictionaryEntry)current;
                    return (ReportingReportUserSettingHistory)de.Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
