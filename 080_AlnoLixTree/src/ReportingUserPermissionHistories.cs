/*
 * Loads and indexes the stored history versions of one parent object, keyed by each entry's
 * StampVersion inside DictionaryBase's hashtable. Init has to run first, because GetMembers needs
 * its root and parent to query history IDs and CreateMember needs them for the factory. Lookups by
 * position, timestamp and version all scan the typed enumerator in sequence.
 */
using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools.Log;
using AlnoLix.Tools.ExtractorTransformer;

namespace AlnoLix.Tree
{
    public class ReportingUserPermissionHistories : DictionaryBase
    {
        /// <summary>
        /// Set to this instance, so storage goes through DictionaryBase's IDictionary members and
        /// its inner hashtable.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        internal ReportingUserPermissionHistories()
        {
            m_diction = this;
        }

        public bool Contains(long key)
        {
            // Since keys are int, a long beyond the int range returns false before the cast; for
            // example, -2147483649 does not wrap to 2147483647.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);   
        }

        public void Clear()
        {
        }
        
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            // A null Parent leaves an earlier parent in place.
            if(Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }

        protected virtual bool InitializeCollection()
        {
            // Members load only into an empty collection, so repeated Init calls do not re-add
            // versions and hit duplicate-key errors.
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
                // The history rows are selected by the parent's type and its Guid written in
                // uppercase.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    ReportingUserPermissionHistory Obj = CreateMember(dr);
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

        internal void AddMemberToCollection(ReportingUserPermissionHistory Obj)
        {
            // A StampVersion already present makes the hashtable throw ArgumentException.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Index order is hashtable enumeration order, not necessarily version order; out-of-range
        /// indexes give null.
        /// </summary>
        public ReportingUserPermissionHistory this[int index] { get { int i = -1; ReportingUserPermissionHistory o = null; ReportingUserPermissionHistoriesEnumerator oEnum = GetEnumerator(); while (oEnum.MoveNext()) { i++; o = oEnum.Current; if (i == index) { return o; } } return null; } }

        private ReportingUserPermissionHistoriesEnumerator GetEnumerator()
        {
            return new ReportingUserPermissionHistoriesEnumerator(base.GetEnumerator());
        }

        public ReportingUserPermissionHistory this[DateTime Index] { get { return TimeStamp(Index); } }

        private ReportingUserPermissionHistory TimeStamp(DateTime TimeStamp)
        {
            ReportingUserPermissionHistory Obj = null;
            ReportingUserPermissionHistoriesEnumerator oEnum = GetEnumerator();
            while (oEnum.MoveNext())
            {
                Obj = oEnum.Current;
                if (Obj != null)
                {
                    // Only an exact StampTime match counts, and the first one found is returned.
                    if (Obj.StampTime.Equals(TimeStamp))   { return Obj; }
                }
            }
            return null;
        }   

        public ReportingUserPermissionHistory GetHistoryByVersion(Int32 Version)
        {
            ReportingUserPermissionHistory Obj = null;
            ReportingUserPermissionHistoriesEnumerator oEnum = GetEnumerator();
            while (oEnum.MoveNext())
            {
                Obj = oEnum.Current;
                // Scans linearly and returns null if no entry has that version.
                if (Obj.StampVersion == Version)
                {
                    return Obj;
                }
            }
            return null;
        }
        
        protected internal ReportingUserPermissionHistory CreateMember(DataRow dr)
        {
            // The factory builds the history for this root and parent, and RefreshStamp fills it
            // from the row before it is keyed.
            ReportingUserPermissionHistory Obj = m_Root.Factory.CreateReportingUserPermissionHistory(m_Root, m_Parent);
            if (Obj != null)
            {
                Obj.RefreshStamp(dr);
            }
            return Obj;
        }

        public class ReportingUserPermissionHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;
            public ReportingUserPermissionHistoriesEnumerator(IEnumerator baseEnum) { this.baseEnumerator = baseEnum; }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            /// <summary>
            /// Casts each DictionaryEntry value to the history type.
            /// </summary>
            public ReportingUserPermissionHistory Current { get { object current = baseEnumerator.Current; return (ReportingUserPermissionHistory)((DictionaryEntry)current).Value; } }
            public void Reset() { baseEnumerator.Reset(); }
        }
    }
}
