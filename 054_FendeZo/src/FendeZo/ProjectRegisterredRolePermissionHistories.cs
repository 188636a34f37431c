namespace FendeZo
{
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.InteropServices;

    /// <summary>
    /// This history holds only the saved versions of one parent, keyed by StampVersion.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual), Description("The history collection object for data type ProjectRegisterredRolePermission"), Guid("bdc8d62b-bdc5-4559-aecc-53c4720e98b8"), ComVisible(true)]
    public class ProjectRegisterredRolePermissionHistories : DictionaryBase
    {
        private IDictionary m_diction;
        private DataObjectBase m_Parent;
        private Root m_Root;

        /// <summary>
        /// m_diction points at this instance so that reads and writes go through the IDictionary
        /// view of DictionaryBase.
        /// </summary>
        internal ProjectRegisterredRolePermissionHistories(Root root)
        {
            this.m_diction = this;
            this.m_Root = root;
        }

        [Description("Tests if the member with the long/Key key is contained in this collection."), DispId(0xc350)]
        public bool Contains(long key)
        {
            return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
        }

        /// <summary>
        /// This hides DictionaryBase.Clear, so COM callers cannot empty the history.
        /// </summary>
        [DispId(0xc351), Description("This method is empty and does nothing. It prevents from being executed.")]
        public void Clear()
        {
        }

        [DispId(0xc352), Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                if (Parent != null)
                {
                    this.m_Parent = Parent;
                }
                this.InitializeCollection();
            }
            catch (Exception exception1)
            {
                throw new COMTreeException(exception1);
            }
        }

        protected virtual bool InitializeCollection()
        {
            // Loading happens only once, while the collection is still empty; later Init calls do
            // not reload.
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
                DataTable table1 = this.m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow row1 in table1.Rows)
                {
                    ProjectRegisterredRolePermissionHistory history1 = this.CreateMember(row1);
                    if (history1 != null)
                    {
                        this.AddMemberToCollection(history1);
                    }
                }
            }
            catch (Exception exception1)
            {
                // The exception is thrown again here, which resets its stack trace.
                throw exception1;
            }
        }

        internal void AddMemberToCollection(ProjectRegisterredRolePermissionHistory Obj)
        {
            // Two rows with the same StampVersion make Add throw.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }

        [Description("Returns a ProjectRegisterredRolePermissionHistory by index. Returns null if no ProjectRegisterredRolePermissionHistory with the given index was found."), DispId(50010)]
        public ProjectRegisterredRolePermissionHistory Item(int index)
        {
            int num1 = -1;
            ProjectRegisterredRolePermissionHistory history1 = null;
            ProjectRegisterredRolePermissionHistoriesEnumerator enumerator1 = this.GetEnumerator();
            while (enumerator1.MoveNext())
            {
                num1++;
                history1 = enumerator1.Current;
                if (num1 == index)
                {
                    return history1;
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

        /// <summary>
        /// The time must match exactly, including ticks.
        /// </summary>
        private ProjectRegisterredRolePermissionHistory TimeStamp(DateTime TimeStamp)
        {
            ProjectRegisterredRolePermissionHistory history1 = null;
            ProjectRegisterredRolePermissionHistoriesEnumerator enumerator1 = this.GetEnumerator();
            while (enumerator1.MoveNext())
            {
                history1 = enumerator1.Current;
                if ((history1 != null) && history1.StampTime.Equals(TimeStamp))
                {
                    return history1;
                }
            }
            return null;
        }

        [Description("Returns a ProjectRegisterredRolePermissionHistory by version. Returns null if no ProjectRegisterredRolePermissionHistory with the given version was found."), DispId(50012)]
        public ProjectRegisterredRolePermissionHistory GetHistoryByVersion(int Version)
        {
            ProjectRegisterredRolePermissionHistory history1 = null;
            ProjectRegisterredRolePermissionHistoriesEnumerator enumerator1 = this.GetEnumerator();
            while (enumerator1.MoveNext())
            {
                history1 = enumerator1.Current;
                if (history1.StampVersion == Version)
                {
                    return history1;
                }
            }
            return null;
        }

        protected internal ProjectRegisterredRolePermissionHistory CreateMember(DataRow dr)
        {
            ProjectRegisterredRolePermissionHistory history1 = new ProjectRegisterredRolePermissionHistory(this.m_Root, this.m_Parent);
            if (history1 != null)
            {
                history1.RefreshStamp(dr);
            }
            return history1;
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
                    return (ProjectRegisterredRolePermissionHistory) ((DictionaryEntry) this.baseEnumerator.Current).Value;
                }
            }
        }
    }
}
