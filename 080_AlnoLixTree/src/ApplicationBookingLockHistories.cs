/*
 * Holds the history rows of one parent object as ApplicationBookingLockHistory entries keyed by
 * StampVersion. Init records the root and parent. While the collection is still empty, GetMembers
 * asks Root.Data for the parent's history IDs and turns each row into an entry through the root's
 * factory and RefreshStamp. Lookups by position, by exact stamp time or by version all walk the
 * same typed enumerator over the base dictionary, so each is a linear scan that returns null when
 * nothing matches.
 */
using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Collection of the history entries of an ApplicationBookingLock, keyed by version.
    /// </summary>
    public class ApplicationBookingLockHistories : DictionaryBase
    {
        #region Variable members
        /// <summary>
        /// Points at this instance so that Add and Contains go through the IDictionary interface of
        /// DictionaryBase rather than its protected members.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
        #endregion
        #region Constructor/Finalize
        internal ApplicationBookingLockHistories()
        {
            m_diction = this;
        }
        #endregion
        public bool Contains(long key)
        {
            // The range check keeps the cast from wrapping: 4294967297 would become 1 after (int),
            // so values outside the int range return false instead of matching another version.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        public new void Clear()
        {
        }
        /// <summary>
        /// A null Parent leaves any parent set earlier in place. The root must be set before
        /// loading, because GetMembers reads Root.Data and Root.Factory.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }
        /// <summary>
        /// Loads only into an empty collection, so calling Init again on a filled one keeps the
        /// existing entries. Returns whether a load ran.
        /// </summary>
        protected virtual bool InitializeCollection()
        {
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
                // The parent's identification is passed as upper-case text, together with its
                // object type.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    ApplicationBookingLockHistory obj = CreateMember(dr);
                    if (obj != null)
                    {
                        AddMemberToCollection(obj);
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
        }
        internal void AddMemberToCollection(ApplicationBookingLockHistory Obj)
        {
            // Entries are keyed by StampVersion; a second entry with the same version makes the
            // underlying dictionary throw.
            m_diction.Add(Obj.StampVersion, Obj);
        }
        public ApplicationBookingLockHistory this[int index]
        {
            get
            {
                // Positions follow the dictionary's enumeration order, which is not guaranteed to
                // be version order. An index below 0 or past the end gives null.
                int position = -1;
                ApplicationBookingLockHistoriesEnumerator enumerator = GetEnumerator();
                while (enumerator.MoveNext())
                {
                    position++;
                    if (position == index)
                    {
                        return enumerator.Current;
                    }
                }
                return null;
            }
        }
        private new ApplicationBookingLockHistoriesEnumerator GetEnumerator()
        {
            return new ApplicationBookingLockHistoriesEnumerator(base.GetEnumerator());
        }
        public ApplicationBookingLockHistory this[DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }
        private ApplicationBookingLockHistory TimeStamp(DateTime TimeStamp)
        {
            ApplicationBookingLockHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                ApplicationBookingLockHistory obj = enumerator.Current;
                // DateTime.Equals compares ticks, so only an exact stamp matches, and the first
                // one found wins.
                if (obj != null && obj.StampTime.Equals(TimeStamp))
                {
                    return obj;
                }
            }
            return null;
        }
        public ApplicationBookingLockHistory GetHistoryByVersion(int Version)
        {
            ApplicationBookingLockHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                ApplicationBookingLockHistory obj = enumerator.Current;
                if (obj.StampVersion == Version)
                {
                    return obj;
                }
            }
            return null;
        }
        protected internal ApplicationBookingLockHistory CreateMember(DataRow dr)
        {
            // The factory may return null; then no row is read and null goes back to GetMembers,
            // which skips it.
            ApplicationBookingLockHistory obj = m_Root.Factory.CreateApplicationBookingLockHistory(m_Root, m_Parent);
            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }
            return obj;
        }
        public class ApplicationBookingLockHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;
            public ApplicationBookingLockHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ApplicationBookingLockHistory Current
            {
                get
                {
                    // Each base item is a DictionaryEntry whose Value is the stored history.
                    return (ApplicationBookingLockHistory)((DictionaryEntry)baseEnumerator.Current).Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
