/*
 * Loads and indexes the stored history versions of one parent object. Each entry is keyed by its
 * StampVersion in the hashtable that DictionaryBase keeps. Init must run first: it sets the root
 * and parent that GetMembers uses to query history IDs, and that CreateMember passes to the
 * factory before filling each stamp from its row. Lookups by position, by exact timestamp and by
 * version all scan the typed enumerator linearly.
 */
using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools.Log;
using AlnoLix.Tools.ExtractorTransformer;

namespace AlnoLix.Tree
{
    public class ReportingReportVariableHistories : DictionaryBase
    {
        /// <summary>
        /// Refers to this instance, so adds and lookups go through DictionaryBase's IDictionary
        /// implementation and its inner hashtable.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        internal ReportingReportVariableHistories()
        {
            m_diction = this;
        }

        public bool Contains(long key)
        {
            // Keys are stored as int, so a long outside the int range returns false before the
            // cast; for example, 2147483648 is rejected instead of wrapping to -2147483648.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);   
        }

        public void Clear()
        {
        }
        
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            // A null Parent keeps any parent set by an earlier call.
            if(Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }

        protected virtual bool InitializeCollection()
        {
            // Loading happens only while the collection is empty, so a second Init does not add
            // the same versions again, which would throw on the duplicate keys.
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
                // The parent's type and its Guid, as an uppercase string, select the history rows.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    ReportingReportVariableHistory Obj = CreateMember(dr);
                    if (Obj != null)
                    {
                        AddMemberToCollection(Obj);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;   
            }
        }

        internal void AddMemberToCollection(ReportingReportVariableHistory Obj)
        {
            // A second history with an already used StampVersion makes the hashtable throw
            // ArgumentException.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Position follows hashtable enumeration order, which need not match version or load
        /// order; a negative or too large index returns null.
        /// </summary>
        public ReportingReportVariableHistory this[int index] { get { int i = -1; ReportingReportVariableHistory o = null; ReportingReportVariableHistoriesEnumerator oEnum = GetEnumerator(); while (oEnum.MoveNext()) { i++; o = oEnum.Current; if (i == index) { return o; } } return null; } }

        private ReportingReportVariableHistoriesEnumerator GetEnumerator()
        {
            return new ReportingReportVariableHistoriesEnumerator(base.GetEnumerator());
        }

        public ReportingReportVariableHistory this[DateTime Index] { get { return TimeStamp(Index); } }

        private ReportingReportVariableHistory TimeStamp(DateTime TimeStamp)
        {
            ReportingReportVariableHistory Obj = null;
            ReportingReportVariableHistoriesEnumerator oEnum = GetEnumerator();
            while (oEnum.MoveNext())
            {
                Obj = oEnum.Current;
                if (Obj != null)
                {
                    // Returns the first history whose StampTime equals the argument exactly, so a
                    // time off by one tick returns null.
                    if (Obj.StampTime.Equals(TimeStamp))   { return Obj; }
                }
            }
            return null;
        }   

        public ReportingReportVariableHistory GetHistoryByVersion(Int32 Version)
        {
            ReportingReportVariableHistory Obj = null;
            ReportingReportVariableHistoriesEnumerator oEnum = GetEnumerator();
            while (oEnum.MoveNext())
            {
                Obj = oEnum.Current;
                // Linear scan rather than a key lookup, returning null when no version matches.
                if (Obj.StampVersion == Version)
                {
                    return Obj;
                }
            }
            return null;
        }
        
        protected internal ReportingReportVariableHistory CreateMember(DataRow dr)
        {
            // RefreshStamp is applied to the new object before it is returned, and
            // AddMemberToCollection then keys it by StampVersion.
            ReportingReportVariableHistory Obj = m_Root.Factory.CreateReportingReportVariableHistory(m_Root, m_Parent);
            if (Obj != null)
            {
                Obj.RefreshStamp(dr);
            }
            return Obj;
        }

        public class ReportingReportVariableHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;
            public ReportingReportVariableHistoriesEnumerator(IEnumerator baseEnum) { this.baseEnumerator = baseEnum; }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            /// <summary>
            /// Casts each DictionaryEntry value to the history type.
            /// </summary>
            public ReportingReportVariableHistory Current { get { object current = baseEnumerator.Current; return (ReportingReportVariableHistory)((DictionaryEntry)current).Value; } }
            public void Reset() { baseEnumerator.Reset(); }
        }
    }
}
