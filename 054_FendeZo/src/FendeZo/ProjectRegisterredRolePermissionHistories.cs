/*
 * Collects the stored versions of one parent data object as
 * ProjectRegisterredRolePermissionHistory members keyed by StampVersion. Init sets the parent and
 * triggers a one-time load. While the collection is still empty, GetMembers queries Root.Data with
 * the parent's object type and upper-cased identification, and builds one member per row through
 * CreateMember. Item, ItemByTime and GetHistoryByVersion then scan the entries with the nested
 * enumerator, in hash table order rather than version order.
 */
namespace FendeZo
{
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.InteropServices;

    [ClassInterface(ClassInterfaceType.AutoDual), Description("The history collection object for data type ProjectRegisterredRolePermission"), Guid("bdc8d62b-bdc5-4559-aecc-53c4720e98b8"), ComVisible(true)]
    public class ProjectRegisterredRolePermissionHistories : DictionaryBase
    {
        /// <summary>
        /// Refers to this instance, giving access to the IDictionary members that DictionaryBase
        /// implements explicitly.
        /// </summary>
        private IDictionary m_diction;
        /// <summary>
        /// Null until Init receives a non-null parent; GetMembers and CreateMember depend on it.
        /// </summary>
        private DataObjectBase m_Parent;
        private Root m_Root;

        internal ProjectRegisterredRolePermissionHistories(Root root)
        {
            this.m_diction = this;
            this.m_Root = root;
        }

        [Description("Tests if the member with the long/Key key is contained in this collection."), DispId(0xc350)]
        public bool Contains(long key)
        {
            // Values outside the int range are rejected before the cast. For example, -4294967295
            // returns false instead of narrowing to 1 and matching version 1.
            return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
        }

        [DispId(0xc351), Description("This method is empty and does nothing. It prevents from being executed.")]
        public void Clear()
        {
        }

        [DispId(0xc352), Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // Passing null leaves the earlier parent in place. With no parent at all, the load
                // fails and surfaces as a COMTreeException.
                if (Parent != null)
                {
                    this.m_Parent = Parent;
                }
                this.InitializeCollection();
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        protected virtual bool InitializeCollection()
        {
            // Members are read only while the collection is empty, so once it is filled, later
            // Init calls leave it unchanged.
            if (base.Count == 0)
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
                // One query fetches all history rows of the parent; each row becomes one member.
                DataTable dt = this.m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    ProjectRegisterredRolePermissionHistory history = this.CreateMember(dr);
                    if (history != null)
                    {
                        this.AddMemberToCollection(history);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        internal void AddMemberToCollection(ProjectRegisterredRolePermissionHistory Obj)
        {
            // Keyed by StampVersion in the underlying hash table; a repeated version makes Add
            // throw and aborts the remaining rows.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }

        [Description("Returns a ProjectRegisterredRolePermissionHistory by index. Returns null if no ProjectRegisterredRolePermissionHistory with the given index was found."), DispId(50010)]
        public ProjectRegisterredRolePermissionHistory Item(int index)
        {
            // Starting at -1 makes the first entry position 0. With two entries, index 2 or -1
            // falls through to null.
            int i = -1;
            ProjectRegisterredRolePermissionHistory history = null;
            ProjectRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                i++;
                history = enumerator.Current;
                if (i == index)
                {
                    return history;
                }
            }
            return null;
        }

        private ProjectRegisterredRolePermissionHistoriesEnumerator GetEnumerator()
        {
            return new ProjectRegisterredRolePermissionHistoriesEnumerator(base.GetEnumerator());
        }

        [Description("Returns a ProjectRegisterredRolePermissionHistory by time stamp.Returns null if no ProjectRegisterredRolePermissionHistory with the correct timestamp was found."), DispId(50011)]
        public ProjectRegisterredRolePermissionHistory ItemByTime(DateTime Index)
        {
            return this.TimeStamp(Index);
        }

        private ProjectRegisterredRolePermissionHistory TimeStamp(DateTime TimeStamp)
        {
            ProjectRegisterredRolePermissionHistory history = null;
            ProjectRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                history = enumerator.Current;
                // Matches on exact StampTime equality and returns the first hit; null entries are
                // skipped.
                if ((history != null) && history.StampTime.Equals(TimeStamp))
                {
                    return history;
                }
            }
            return null;
        }

        [Description("Returns a ProjectRegisterredRolePermissionHistory by version. Returns null if no ProjectRegisterredRolePermissionHistory with the given version was found."), DispId(50012)]
        public ProjectRegisterredRolePermissionHistory GetHistoryByVersion(int Version)
        {
            ProjectRegisterredRolePermissionHistory history = null;
            ProjectRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                history = enumerator.Current;
                // Scans entries instead of indexing by the version key; returns null when nothing
                // matches.
                if (history.StampVersion == Version)
                {
                    return history;
                }
            }
            return null;
        }

        protected internal ProjectRegisterredRolePermissionHistory CreateMember(DataRow dr)
        {
            // The new member shares this collection's root and parent and takes its stamp data
            // from the row.
            ProjectRegisterredRolePermissionHistory history = new ProjectRegisterredRolePermissionHistory(this.m_Root, this.m_Parent);
            if (history != null)
            {
                history.RefreshStamp(dr);
            }
            return history;
        }

        public class ProjectRegisterredRolePermissionHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public ProjectRegisterredRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }

            public ProjectRegisterredRolePermissionHistory Current
            {
                get
                {
                    // The base enumerator yields DictionaryEntry items; the history is their
                    // Value.
                    return (ProjectRegisterredRolePermissionHistory) ((DictionaryEntry) this.baseEnumerator.Current).Value;
                }
            }
        }
    }
}
