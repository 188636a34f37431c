/*
 * Holds the history entries of one data object in the DictionaryBase hashtable, keyed by stamp
 * version. Init stores the parent and, while the collection is still empty, queries
 * Root.Data.SelectHistoryIDs with the parent's object type and uppercased Guid. Each returned row
 * becomes a history object filled by RefreshStamp. Lookups by position, time or version all walk
 * the entries through a typed enumerator that unwraps the DictionaryEntry values.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using AlnoLix.Tools.Log;
using System.Data;
using AlnoLix.Tools;

namespace FendeZo
{
    /// <summary>
    /// The history collection object for data type SsoCustomGroup
    /// </summary>
    [GuidAttribute("bdb7ac36-7ba5-4557-b26b-2ffd2c9e1258")]
    [ComVisibleAttribute(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [System.ComponentModel.Description("The history collection object for data type SsoCustomGroup")]
    public class SsoCustomGroupHistories : System.Collections.DictionaryBase
    {
        /// <summary>
        /// Refers to this same object as IDictionary, so Add and Contains go through
        /// DictionaryBase's IDictionary implementation and its inner hashtable.
        /// </summary>
        private System.Collections.IDictionary m_diction;
        private Root m_Root;
        /// <summary>
        /// Set by Init. If Init is first called with null, GetMembers fails on the null parent and
        /// Init reports the error as COMTreeException.
        /// </summary>
        private DataObjectBase m_Parent = null;

        internal SsoCustomGroupHistories(Root root)
        {
            m_diction = this;
            m_Root = root;
        }

        #region Contains

        /// <summary>
        /// Tests if the member with the long/Key key is contained in this collection.
        /// </summary>
        [DispId(50000)]
        [System.ComponentModel.Description("Tests if the member with the long/Key key is contained in this collection.")]
        public bool Contains(long key)
        {
            // Keys are int stamp versions, so a long key is looked up as the matching int key.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        #endregion

        #region Clear

        /// <summary>
        /// This method is empty and does nothing. It prevents from being executed.
        /// </summary>
        [DispId(50001)]
        [System.ComponentModel.Description("This method is empty and does nothing. It prevents from being executed.")]
        public void Clear()
        {
        }
        #endregion

        #region Init (Recommend to use)
        /// <summary>
        /// Init the collection with the object related to the parent only 
        /// </summary>
        [DispId(50002)]
        [System.ComponentModel.Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // A null Parent keeps the parent set by an earlier Init.
                if (Parent != null)
                {
                    m_Parent = Parent;
                }
                InitializeCollection();
            }

            catch (Exception exp)
            {
                throw new COMTreeException(exp);
            }
        }

        protected virtual bool InitializeCollection()
        {
            // Loads only while empty, so a second Init on a filled collection neither reloads nor
            // duplicates entries. The return value tells whether a load happened.
            if (Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }


        /// <summary>
        /// Init the collection with all objects
        /// </summary>
        private void GetMembers()
        {
            try
            {
                // The parent's Guid is uppercased before the query, and every returned row becomes
                // one history entry.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    SsoCustomGroupHistory mem = CreateMember(dr);
                    if (mem != null)
                    {
                        AddMemberToCollection(mem);
                    }
                }
            }
            catch (Exception Ex)
            {
                throw (Ex);
            }
        }

        internal void AddMemberToCollection(SsoCustomGroupHistory Obj)
        {
            // Entries are keyed by StampVersion. If two rows share a version, the second Add
            // throws ArgumentException, which aborts the load.
            m_diction.Add(Obj.StampVersion, Obj);
        }
        #endregion
        #region Item
        /// <summary>
        /// Returns a SsoCustomGroupHistory by index. Returns null if no SsoCustomGroupHistory with the given index was found.
        /// </summary>
        [DispId(50010)]
        [System.ComponentModel.Description("Returns a SsoCustomGroupHistory by index. Returns null if no SsoCustomGroupHistory with the given index was found.")]
        public SsoCustomGroupHistory Item(int index)
        {
            // Counts entries from zero in hashtable order, which need not follow version or time
            // order. Index 0 is whichever entry the hashtable yields first, and an out-of-range
            // index returns null.
            int iCount = -1;
            SsoCustomGroupHistory objHistory = null;
            SsoCustomGroupHistoriesEnumerator iter = this.GetEnumerator();
            while (iter.MoveNext())
            {
                iCount++;
                objHistory = iter.Current;
                if (iCount == index)
                    return objHistory;
            }
            return null;
        }

        private SsoCustomGroupHistoriesEnumerator GetEnumerator()
        {			
            return new SsoCustomGroupHistoriesEnumerator(base.GetEnumerator());
        }
        #endregion

        #region ItemByTime

        /// <summary>
        /// Returns a SsoCustomGroupHistory by time stamp.Returns null if no SsoCustomGroupHistory with the correct timestamp was found.
        /// </summary>
        [DispId(50011)]
        [System.ComponentModel.Description("Returns a SsoCustomGroupHistory by time stamp.Returns null if no SsoCustomGroupHistory with the correct timestamp was found.")]
        public SsoCustomGroupHistory ItemByTime(DateTime Index)
        {
            return TimeStamp(Index);
        }

        private SsoCustomGroupHistory TimeStamp(DateTime TimeStamp)
        {
            SsoCustomGroupHistory objHistory = null;
            SsoCustomGroupHistoriesEnumerator iter = this.GetEnumerator();
            while (iter.MoveNext())
            {
                objHistory = iter.Current;
                if (objHistory != null)
                {
                    // DateTime.Equals compares ticks, so the stamp time must match to the tick.
                    // The first match in enumeration order is returned.
                    if (objHistory.StampTime.Equals(TimeStamp))
                        return objHistory;
                }
            }
            return null;
        }
        #endregion

        #region GetHistoryByVersion

        /// <summary>
        /// Returns a SsoCustomGroupHistory by version. Returns null if no SsoCustomGroupHistory with the given version was found.
        /// </summary>
        [DispId(50012)]
        [System.ComponentModel.Description("Returns a SsoCustomGroupHistory by version. Returns null if no SsoCustomGroupHistory with the given version was found.")]
        public SsoCustomGroupHistory GetHistoryByVersion(int Version)
        {
            SsoCustomGroupHistory objHistory = null;
            SsoCustomGroupHistoriesEnumerator iter = this.GetEnumerator();
            while (iter.MoveNext())
            {
                objHistory = iter.Current;
                // Scans the entries and returns the first with this StampVersion, or null if none
                // has it.
                if (objHistory.StampVersion == Version)
                    return objHistory;
            }
            return null;
        }
        #endregion

        #region CreateMember
        protected internal SsoCustomGroupHistory CreateMember(DataRow dr)
        {
            // A newly constructed object is never null, so every row yields an entry, with its
            // stamp fields read from the row.
            SsoCustomGroupHistory obj = new SsoCustomGroupHistory(m_Root, m_Parent);
            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }
            return obj;
        }
        #endregion
        
        /// <summary>
        /// Typed view over the DictionaryBase enumerator: Current unwraps the DictionaryEntry and
        /// casts its Value to SsoCustomGroupHistory.
        /// </summary>
        public class SsoCustomGroupHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;
            public SsoCustomGroupHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }
            public SsoCustomGroupHistory Current
            {
                get { object obj = this.baseEnumerator.Current; return (SsoCustomGroupHistory)((DictionaryEntry)obj).Value; }
            }
            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
    }
}
