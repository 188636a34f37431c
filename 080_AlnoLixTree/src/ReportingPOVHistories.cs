/*
 * Collects the history stamps of one parent object in a DictionaryBase keyed by StampVersion. Init
 * stores the root and parent, and loads members only while the collection is empty. GetMembers
 * asks the data layer for the parent's history rows by object type and upper-case id. CreateMember
 * turns each row into a ReportingPOVHistory whose stamp is taken from that row. Lookups by
 * position, by stamp time and by version all walk the same typed enumerator over the dictionary
 * entries.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using System;
    using System.Collections;
    using System.Data;

    public class ReportingPOVHistories : DictionaryBase
    {
        /// <summary>
        /// Points at this instance, so adds and lookups go through DictionaryBase's own IDictionary
        /// implementation.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        internal ReportingPOVHistories()
        {
            this.m_diction = this;
        }

        /// <summary>
        /// Values outside the int range return false without a lookup, because keys are looked up
        /// as int. For example, 5000000000 gives false, while 7 is checked as key 7.
        /// </summary>
        public bool Contains(long key)
        {
            return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
        }

        public void Clear()
        {
        }

        /// <summary>
        /// A null Parent keeps the parent already stored. Loading runs only on an empty collection,
        /// so calling Init again does not reload or duplicate members.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            this.m_Root = root;
            if (Parent != null)
            {
                this.m_Parent = Parent;
            }
            this.InitializeCollection();
        }

        /// <summary>
        /// Returns true when it loaded members, and false when members were already present.
        /// </summary>
        protected virtual bool InitializeCollection()
        {
            if (base.Count == 0)
            {
                this.GetMembers();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Exceptions from the query or from member creation reach the caller.
        /// </summary>
        private void GetMembers()
        {
            try
            {
                foreach (DataRow dr in this.m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper()).Rows)
                {
                    ReportingPOVHistory obj = this.CreateMember(dr);
                    // Null results from the factory are skipped.
                    if (obj != null)
                    {
                        this.AddMemberToCollection(obj);
                    }
                }
            }
            catch (Exception exception)
            {
                throw exception;
            }
        }

        /// <summary>
        /// Keys by StampVersion, so a second history with the same version is rejected by
        /// DictionaryBase with an ArgumentException.
        /// </summary>
        internal void AddMemberToCollection(ReportingPOVHistory Obj)
        {
            this.m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Counts positions along the enumeration, which follows the underlying hashtable's order
        /// and not necessarily version order. A negative or too-large index gives null.
        /// </summary>
        public ReportingPOVHistory this[int index]
        {
            get
            {
                int num = -1;
                ReportingPOVHistory history = null;
                ReportingPOVHistoriesEnumerator enumerator = this.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    num++;
                    history = enumerator.Current;
                    if (num == index)
                    {
                        return history;
                    }
                }
                return null;
            }
        }

            private ReportingPOVHistoriesEnumerator GetEnumerator()
            {
                return new ReportingPOVHistoriesEnumerator(base.GetEnumerator());
            }

        public ReportingPOVHistory this[DateTime Index]
        {
            get
            {
                return this.TimeStamp(Index);
            }
        }

        /// <summary>
        /// Requires an exact DateTime.Equals match with a member's StampTime, which means equal
        /// ticks. Null entries are skipped, and no match gives null.
        /// </summary>
        private ReportingPOVHistory TimeStamp(DateTime TimeStamp)
        {
            ReportingPOVHistory history = null;
            ReportingPOVHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                history = enumerator.Current;
                if (history != null)
                {
                    if (history.StampTime.Equals(TimeStamp))
                    {
                        return history;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Scans the entries for one with the given StampVersion, and returns null when none
        /// matches.
        /// </summary>
        public ReportingPOVHistory GetHistoryByVersion(int Version)
        {
            ReportingPOVHistory history = null;
            ReportingPOVHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                history = enumerator.Current;
                if (history.StampVersion == Version)
                {
                    return history;
                }
            }
            return null;
        }

        /// <summary>
        /// The factory gets the root and the parent, and RefreshStamp applies the row's stamp data
        /// to the new history.
        /// </summary>
        protected internal ReportingPOVHistory CreateMember(DataRow dr)
        {
            ReportingPOVHistory history = this.m_Root.Factory.CreateReportingPOVHistory(this.m_Root, this.m_Parent);
            if (history != null)
            {
                history.RefreshStamp(dr);
            }
            return history;
        }

            /// <summary>
            /// Class encapsulating IEnumerator
            /// </summary>
            public class ReportingPOVHistoriesEnumerator
                {
                    /// <summary>
                    /// Private Enumerator object
                    /// </summary>
                    private System.Collections.IEnumerator baseEnumerator;
                    /// <summary>
                    /// Initializes the class instance
                    /// </summary>
                    /// <param name="baseEnum">Enumerator which should be encapsulated</param>
                    public ReportingPOVHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
                    {
                        baseEnumerator = baseEnum;
                    }
                    /// <summary>
                    /// Increses the enumerator position
                    /// </summary>
                    public bool MoveNext()
                    {
                        return baseEnumerator.MoveNext();
                    }
                    /// <summary>
                    /// Gets the current element in the enumeration
                    /// </summary>
            public ReportingPOVHistory Current
                    {
                        get
                        {
                            // DictionaryBase enumerates DictionaryEntry items, so the history sits
                            // in Value.
                            System.Collections.DictionaryEntry values = (System.Collections.DictionaryEntry)baseEnumerator.Current;
                            return (ReportingPOVHistory)values.Value;
                        }
                    }
                    /// <summary>
                    /// Reset enumerator
                    /// </summary>
                    public void Reset()
                    {
                        baseEnumerator.Reset();
                    }
        }
    }
}
