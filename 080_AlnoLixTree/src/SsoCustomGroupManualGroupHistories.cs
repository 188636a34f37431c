/*
 * Loads and holds the stored history entries of one parent object, keyed by their StampVersion.
 * Init records the root and the parent, and if the collection is still empty, GetMembers asks the
 * root's data layer for the history IDs that match the parent's object type and upper-cased
 * identification. It builds one history object per row through the root's factory and adds each
 * one. Lookups by position, stamp time or version all walk the dictionary through the typed
 * enumerator, so each is a linear scan.
 */
using System;
using System.Linq;
using System.Collections;
using System.Collections.Generic;

namespace AlnoLix.Tree
{
    public class SsoCustomGroupManualGroupHistories : System.Collections.DictionaryBase
    {
        #region Member Variables
        private System.Collections.IDictionary m_diction;
        private Root m_Root = null;
        private DataObjectBase m_Parent = null;
        #endregion

        #region ForceAdd
        internal SsoCustomGroupManualGroupHistories()
        {
            // The dictionary is reached through its own IDictionary view, so Add and Contains work
            // on the inner table that DictionaryBase keeps.
            this.m_diction = this;
        }
        public new bool Contains(long key)
        {
            return this.m_diction.Contains(key);
        }
        public new void Clear()
        {
        }
        public void Init(Root root, DataObjectBase Parent)
        {
            this.m_Root = root;
            // A null Parent keeps the parent from an earlier Init. A parent must be set before the
            // first load, because GetMembers reads it.
            if (Parent != null)
            {
                this.m_Parent = Parent;
            }
            this.InitializeCollection();
        }
        protected virtual bool InitializeCollection()
        {
            // Loading only when the collection is empty means a second Init on a filled collection
            // does not add the same versions again.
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
                System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
                SsoCustomGroupManualGroupHistory tDataObject;
                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    tDataObject = this.CreateMember(dr);
                    // A null from CreateMember, which happens when the factory creates nothing,
                    // skips the row instead of stopping the load.
                    if (tDataObject != null)
                    {
                        this.AddMemberToCollection(tDataObject);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        internal void AddMemberToCollection(SsoCustomGroupManualGroupHistory Obj)
        {
            // Entries are keyed by StampVersion, so two rows with the same version make the second
            // Add throw ArgumentException.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }
        #endregion

        #region Public Properties(all properties must be done in agro-mode)
        public SsoCustomGroupManualGroupHistory this[int index]
        {
            get
            {
                // Position counts from 0 in the dictionary's enumeration order, which is not the
                // order the rows were loaded in. An index out of range, negative included, returns
                // null.
                int curIndex = -1;
                SsoCustomGroupManualGroupHistory curObj = null;
                SsoCustomGroupManualGroupHistoriesEnumerator enumerator = this.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    ++curIndex;
                    curObj = enumerator.Current;
                    if (curIndex == index)
                    {
                        return curObj;
                    }
                }
                return null;
            }
        }
        private new SsoCustomGroupManualGroupHistoriesEnumerator GetEnumerator()
        {
            return new SsoCustomGroupManualGroupHistoriesEnumerator(base.GetEnumerator());
        }
        public SsoCustomGroupManualGroupHistory this[DateTime Index]
        {
            get
            {
                return this.TimeStamp(Index);
            }
        }
        private SsoCustomGroupManualGroupHistory TimeStamp(DateTime TimeStamp)
        {
            SsoCustomGroupManualGroupHistory retVal = null;
            SsoCustomGroupManualGroupHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                retVal = enumerator.Current;
                if (retVal != null)
                {
                    // DateTime.Equals needs identical ticks, so a time that differs by any
                    // fraction of a second finds nothing.
                    if (retVal.StampTime.Equals(TimeStamp))
                    {
                        return retVal;
                    }
                }
            }
            return null;
        }
        public SsoCustomGroupManualGroupHistory GetHistoryByVersion(int Version)
        {
            SsoCustomGroupManualGroupHistory retVal = null;
            SsoCustomGroupManualGroupHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                retVal = enumerator.Current;
                // The first entry in enumeration order whose StampVersion equals Version is
                // returned; otherwise the method returns null.
                if (retVal.StampVersion == Version)
                {
                    return retVal;
                }
            }
            return null;
        }
        protected internal SsoCustomGroupManualGroupHistory CreateMember(System.Data.DataRow dr)
        {
            SsoCustomGroupManualGroupHistory mem = this.m_Root.Factory.CreateSsoCustomGroupManualGroupHistory(this.m_Root, this.m_Parent);
            if (mem != null)
            {
                // RefreshStamp fills the new entry from the row. A null from the factory is
                // returned as it is.
                mem.RefreshStamp(dr);
            }
            return mem;
        }
        #endregion

        public class SsoCustomGroupManualGroupHistoriesEnumerator
        {
            IEnumerator baseEnumerator;

            public SsoCustomGroupManualGroupHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public SsoCustomGroupManualGroupHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Each entry from the inner table is a DictionaryEntry whose Value is the
                    // history object; its key, the version, is dropped.
                    return (SsoCustomGroupManualGroupHistory)((System.Collections.DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
    }
}
