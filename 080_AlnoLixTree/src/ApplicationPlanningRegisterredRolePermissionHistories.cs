using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.LogAPI;



namespace AlnoLix.Tree
{
    /// <summary>
    /// ApplicationPlanningRegisterredRolePermissionHistories class
    /// </summary>
    public class ApplicationPlanningRegisterredRolePermissionHistories : DictionaryBase
    {
        #region MemberVariables

        private IDictionary m_diction = null;		//< internal hash table which holds the objects in the collection

        private Root m_Root = null;
        private DataObjectBase m_Parent = null;

        #endregion

        #region Constructors

        /// <summary>
        /// This constructor should never be used by the programmer.
        /// </summary>

        internal ApplicationPlanningRegisterredRolePermissionHistories()
        {
            m_diction = this;
        }

        #endregion



        /// <summary>
        /// Loads from the database at once if the collection is empty. A null Parent keeps any
        /// earlier m_Parent, and if there is none, GetMembers fails on the null parent.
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
        /// Runs only once on an empty collection, so calling Init again on a filled collection does
        /// not load again.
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
            // Fetch data from database
            try
            {
                // The parent id is passed in upper case, so the query compares against the
                // upper-case Guid text.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                ApplicationPlanningRegisterredRolePermissionHistory obj;

                foreach (DataRow dr in dt.Rows)
                {
                    obj = CreateMember(dr);

                    if (obj != null)
                    {
                        AddMemberToCollection(obj);
                    }
                }
            }
            catch (Exception e)
            {
                // The rethrow uses throw e, which restarts the exception's stack trace at this
                // line.
                throw e;
            }
        }



        /// <summary>
        /// This method adds a member to the collection.
        /// </summary>
        /// <param name="Obj">Member object.</param>
        internal void AddMemberToCollection(ApplicationPlanningRegisterredRolePermissionHistory Obj)
        {
            // Hashtable.Add throws on a duplicate key, so two rows with the same StampVersion stop
            // the load. Keys are StampVersion values, not positions.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }



        public class ApplicationPlanningRegisterredRolePermissionHistoriesEnumerator
        {
            #region members

            private System.Collections.IEnumerator baseEnumerator;

            #endregion

            public ApplicationPlanningRegisterredRolePermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }
            public ApplicationPlanningRegisterredRolePermissionHistory Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (ApplicationPlanningRegisterredRolePermissionHistory)((
                        System.Collections.DictionaryEntry)obj).Value;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }



        }



        /// <summary>
        /// CreateMember
        /// </summary>
        /// <param name="dr"></param>
        /// <returns></returns>
        protected internal ApplicationPlanningRegisterredRolePermissionHistory CreateMember(DataRow dr)
        {
            // Only the stamp fields are read from the row here. The detail fields are loaded later
            // on demand.
            ApplicationPlanningRegisterredRolePermissionHistory obj = m_Root.Factory.CreateApplicationPlanningRegisterredRolePermissionHistory(m_Root, m_Parent);
            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }
            return obj;
        }

        /// <summary>
        /// This indexer property supports the access to the objects in the collection through their index, meaning that the first member added has the index 0, the second 1, etc.
        /// </summary>
        public ApplicationPlanningRegisterredRolePermissionHistory this[int index]
        {
            // Position follows hash table enumeration, not version order, so index 0 is not
            // necessarily the oldest entry. An index out of range returns null.
            get
            {
                int count = -1; // count will start at 0 when the loop below starts.
                ApplicationPlanningRegisterredRolePermissionHistory current = null;
                ApplicationPlanningRegisterredRolePermissionHistories.ApplicationPlanningRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    count++;
                    current = enumerator.Current;
                    if (count == index)
                    {
                        return current;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// This method is used for enumerating all objects in the collection.
        /// </summary>
        /// <returns>An enumerator object.</returns>

        private ApplicationPlanningRegisterredRolePermissionHistories.ApplicationPlanningRegisterredRolePermissionHistoriesEnumerator GetEnumerator()
        {
            return new ApplicationPlanningRegisterredRolePermissionHistories.ApplicationPlanningRegisterredRolePermissionHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// This indexer property supports the access to the History of an object.
        /// </summary>
        /// <param name="Index">StampTime</param>
        public ApplicationPlanningRegisterredRolePermissionHistory this[DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }
        /// <summary>Finds the HistoryObject from the StampTime. (-list TimeStamp)</summary>
        /// <param name="TimeStamp">StampTime</param>

        private ApplicationPlanningRegisterredRolePermissionHistory TimeStamp(DateTime TimeStamp)
        {

            ApplicationPlanningRegisterredRolePermissionHistory current = null;
            ApplicationPlanningRegisterredRolePermissionHistories.ApplicationPlanningRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                current = enumerator.Current;
                if (current != null)
                {
                    // Matching is exact to the DateTime tick, and Kind is ignored. The first match
                    // found is returned.
                    if (current.StampTime.Equals(TimeStamp))
                    {
                        return current;
                    }
                }

            }
            return null;

        }

        /// <summary>Finds the HistoryObject from the StampVersion.</summary>
        /// <param name="Version">StampVersion</param>
        public ApplicationPlanningRegisterredRolePermissionHistory GetHistoryByVersion(Int32 Version)
        {
            ApplicationPlanningRegisterredRolePermissionHistory current = null;
            ApplicationPlanningRegisterredRolePermissionHistories.ApplicationPlanningRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                current = enumerator.Current;
                // A linear scan even though the keys are versions. Unlike TimeStamp, there is no
                // null check on current here.
                if (current.StampVersion == Version)
                {
                    return current;
                }
            }
            return null;
        }


        /// <summary>
        /// Keys are int stamp versions, so a long key is looked up as the matching int key.
        /// </summary>
        public bool Contains(long key)
        {
            return (key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key));
        }
        /// <summary>
        /// Hides DictionaryBase.Clear and does nothing, so a call through this type leaves the
        /// loaded history in place. A call through the base type still clears it.
        /// </summary>
        public new void Clear()
        {
        }
    }
}
