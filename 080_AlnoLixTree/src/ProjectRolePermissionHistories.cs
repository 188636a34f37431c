/*
 * Loads and indexes the stored history versions of one parent object's role permissions. Init
 * records the Root and parent; when the collection is empty, GetMembers asks Root().Data for the
 * parent's history IDs and turns each row into a ProjectRolePermissionHistory through the factory.
 * Entries are keyed by StampVersion in the underlying DictionaryBase. The integer, DateTime and
 * version lookups all walk its enumeration linearly. Each history object fills its permission
 * fields lazily on first property read.
 */
using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    #region ProjectRolePermissionHistories class
    public class ProjectRolePermissionHistories : DictionaryBase
    {
        #region Generated Methods
        internal ProjectRolePermissionHistories()
        {
            // m_diction points to this instance's own IDictionary view, so Add and Contains go
            // through DictionaryBase's internal Hashtable. Enumeration order therefore follows
            // that table, not version order.
            m_diction = this;
        }

        
        #endregion Generated Methods
        #region Public Methods
        public bool Contains(long key)
        {
            // Lookups use an int key, so a long is range-checked before narrowing. Example: 5
            // becomes Contains(5), while 3000000000 returns false instead of being cast, which
            // would wrap it to -1294967296.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        public void Clear()
        {
            //Not implemented because removing an item from a collection
            //of history objects doesn't really make sense
        }

        /// <summary>
        /// A null Parent keeps any parent already set, so a later Init(root, null) reuses the
        /// earlier one. GetMembers needs a parent, because it calls m_Parent.ObjectType().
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
        /// Loads only when Count is 0, so calling Init again on a filled collection neither reloads
        /// nor adds duplicate keys. The return value tells whether a load was started.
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
                // The parent's GUID is upper-cased before being passed, together with its object
                // type, to SelectHistoryIDs; each returned row becomes one history entry.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                ProjectRolePermissionHistory obj;

                foreach (DataRow dr in dt.Rows)
                {
                    obj = CreateMember(dr);
                    if (obj != null)
                    {
                        AddMemberToCollection(obj);
                    }

                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        internal void AddMemberToCollection(ProjectRolePermissionHistory Obj)
        {
            // Keyed by StampVersion, so two rows with the same version make Hashtable.Add throw
            // ArgumentException, which GetMembers passes on.
            m_diction.Add(Obj.StampVersion, Obj);
        }
        /// <summary>
        /// Counts positions from 0 while enumerating and returns the entry at Index, or null for a
        /// negative or too-large index. Positions follow hash order.
        /// </summary>
        public ProjectRolePermissionHistory this[int index]
        {
            get
            {
                int i = -1;
                ProjectRolePermissionHistory result = null;

                ProjectRolePermissionHistoriesEnumerator enumerator = GetEnumerator();

                while (enumerator.MoveNext())
                {
                    i++;
                    result = enumerator.Current;
                    if (i == index)
                    {
                        return result;
                    }
                }
                return null;
            }
        }
        private ProjectRolePermissionHistories.ProjectRolePermissionHistoriesEnumerator GetEnumerator()
        {
            return new ProjectRolePermissionHistories.ProjectRolePermissionHistoriesEnumerator(base.GetEnumerator());
        }
        public ProjectRolePermissionHistory this[System.DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }
        /// <summary>
        /// DateTime.Equals compares ticks, so StampTime must match exactly; a value one tick off
        /// returns null.
        /// </summary>
        private ProjectRolePermissionHistory TimeStamp(System.DateTime TimeStamp)
        {
            //Not need to throw TimeIndexerDoenNotExistException (copied from the other Project* classes)
            //because returning null always has been enough.
            ProjectRolePermissionHistory result = null;

            ProjectRolePermissionHistories.ProjectRolePermissionHistoriesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                result = enumerator.Current;
                if (result != null)
                {
                    if (result.StampTime.Equals(TimeStamp))
                    {
                        return result;
                    }
                }
            }

            return null;
        }
        /// <summary>
        /// Compares each entry's StampVersion with Version and returns the first match, or null
        /// when none matches.
        /// </summary>
        public ProjectRolePermissionHistory GetHistoryByVersion(int Version)
        {
            ProjectRolePermissionHistory result = null;
            ProjectRolePermissionHistories.ProjectRolePermissionHistoriesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                result = enumerator.Current;
                if (result.StampVersion == Version)
                {
                    return result;
                }
            }
            return null;
        }
        #endregion // Public methods

        #region Enumerator class
        public class ProjectRolePermissionHistoriesEnumerator
        {
            public ProjectRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ProjectRolePermissionHistory Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    // Unwraps the DictionaryEntry produced by DictionaryBase's enumerator and
                    // casts its Value to the history type.
                    return (ProjectRolePermissionHistory)((DictionaryEntry)(obj)).Value;
                }
            }
            #region methods
            public void Reset()
            {
                baseEnumerator.Reset();
            }
            #endregion
            IEnumerator baseEnumerator;
        }
        #endregion // Enumerator Class

        #region Overrides
        protected internal ProjectRolePermissionHistory CreateMember(DataRow dr)
        {
            // The new history takes only its stamp from the row through RefreshStamp. Its
            // permission fields stay unread until a getter finds Loaded false.
            ProjectRolePermissionHistory newMember = m_Root.Factory.CreateProjectRolePermissionHistory(m_Root, m_Parent);
            if (newMember != null)
            {
                newMember.RefreshStamp(dr);
            }
            return newMember;
        }
        #endregion
        #region members
        private System.Collections.IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
        #endregion members
    }

    #endregion ProjectRolePermissionHistories class
    #region ProjectRolePermissionHistory class
    /// <summary>
    /// One historical snapshot of a role-permission link, read through getters that load on demand
    /// when Loaded is false.
    /// </summary>
    public class ProjectRolePermissionHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDRole;
        private Guid m_IDPermission;
        private bool m_Selected;


        #region Generated Methods
        internal ProjectRolePermissionHistory(DataObjectBase Parent)
            : base(Parent)
        {
        }
        #endregion Generated Methods
    
        #region Member Setter
        /// <summary>
        /// All four columns are required: ID, IDRole and IDPermission go through
        /// DWConvertion.ToGuid and Selected through DWConvertion.ToBoolean, with no DBNull
        /// branches.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
            m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
            m_Selected = DWConvertion.ToBoolean(dr["Selected"]);
        }
        #endregion Member Setter
    
        #region Accessors
        public Guid ID
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_ID;
            }
        }
        public Guid IDRole
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDRole;
            }
        }
        public Guid IDPermission
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_IDPermission;
            }
        }
        public bool Selected
        {
            get
            {
                if (!Loaded) GetMembers();
                return m_Selected;
            }
        }
        #endregion Accessors
    }

    #endregion ProjectRolePermissionHistory class
}
