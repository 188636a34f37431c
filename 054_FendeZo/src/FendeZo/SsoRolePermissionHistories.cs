/*
 * Holds the history entries of one parent object for COM clients, keyed by their stamp version.
 * Init records the parent and, if the collection is still empty, loads the history IDs for the
 * parent's object type and upper-cased identification through the root's data object, turning each
 * row into an SsoRolePermissionHistory. Lookups by position, stamp time and version scan the
 * stored values, and a nested enumerator unwraps dictionary entries into history objects.
 */
namespace FendeZo
{
    using AlnoLix.Tools;
    using System;
    using System.ComponentModel;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Data;

    [ClassInterface(ClassInterfaceType.AutoDual) ,Guid("40cf1c22-f12f-471a-83b6-3c109d684d72"), ComVisible(true), Description("The history collection object for data type SsoRolePermission")]
    public class SsoRolePermissionHistories : DictionaryBase
    {
        /// <summary>
        /// m_diction is this collection seen as IDictionary, which gives access to the members
        /// DictionaryBase implements explicitly, such as Add, Contains and Values; root supplies
        /// the data object used for loading.
        /// </summary>
        internal SsoRolePermissionHistories(Root root)
        {
            m_diction = this;
            m_Root = root;
        }
        
        [DispId(50000), Description("Tests if the member with the long/Key key is contained in this collection.")]
        public bool Contains(long key)
        {
            // Keys are int stamp versions, so a long key is looked up as the matching int key.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        

        [Description("This method is empty and does nothing. It prevents from being executed."), DispId(50001)]
        public new void Clear()
        {
       }
        
        [Description("Init the collection with the object related to the parent only"), DispId(50002)]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // A null parent keeps the one set earlier; loading needs a parent, since
                // GetMembers reads its type and identification.
                if (Parent != null)
                {
                    m_Parent = Parent;
                }
                InitializeCollection();
            }
            catch (Exception exc)
            {
                throw new COMTreeException(exc);
            }
        }
       
        protected virtual bool InitializeCollection()
        {
            // Loads only into an empty collection, so a second Init on a filled collection keeps
            // the old members, even when it is given a different parent.
            if (this.Count == 0)    
            {
                GetMembers();
                return true;
            }
            return false; // No member initialization - the collection is containing members already
        }

        private void GetMembers()
        {
            try
            {
                // Needs a logged-in root, because the query goes through Root.Data.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    SsoRolePermissionHistory Member = CreateMember(dr);
                    if (Member != null)
                        AddMemberToCollection(Member);
                }
            }
            catch (Exception exc)
            {
                // Any failure is rethrown to Init, which wraps it in COMTreeException.
                throw exc;
            }

        }

        internal void AddMemberToCollection(SsoRolePermissionHistory Obj)
        {
            // The stamp version is the key, so two rows with the same version make Add throw
            // ArgumentException and stop the load.
            m_diction.Add(Obj.StampVersion, Obj);       
        }


        [Description("Returns a SsoRolePermissionHistory by index. Returns null if no SsoRolePermissionHistory with the given index was found."), DispId(50010)]
        public SsoRolePermissionHistory Item(Int32 index)
        {
            // Walks the values in dictionary order, counting from 0; a negative index, or one at
            // or past Count, returns null. The underlying hash table does not keep insertion
            // order, so positions need not follow the order of the rows.
            Int32 count = -1;
            SsoRolePermissionHistory ActObj = null;
            foreach (SsoRolePermissionHistory Member in m_diction.Values)
            {
                count++;
                ActObj = Member;
                if (count == index)
                {
                    return ActObj;
                }
            }
            return null;
            
        }
        /// <summary>
        /// This is a private, non-interface GetEnumerator; foreach binds only to a public one, so
        /// the loops of this class walk m_diction.Values. It unwraps DictionaryEntry values.
        /// </summary>
        private SsoRolePermissionHistoriesEnumerator GetEnumerator()
        {
            return new SsoRolePermissionHistoriesEnumerator(base.GetEnumerator());
        }
        [Description("Returns a SsoRolePermissionHistory by time stamp.Returns null if no SsoRolePermissionHistory with the correct timestamp was found."), DispId(50011)]
        public SsoRolePermissionHistory ItemByTime(DateTime Index)
        {
            return  this.TimeStamp(Index);
        }
        private SsoRolePermissionHistory TimeStamp(DateTime TimeStamp)
        {
            SsoRolePermissionHistory Child = null;
            foreach (SsoRolePermissionHistory Member in m_diction.Values)
            {
                Child = Member;
                if (Child != null)
                {
                    // DateTime.Equals compares ticks, so the time must match to the tick; the
                    // first match in enumeration order is returned.
                    if (Child.StampTime.Equals(TimeStamp))
                    {
                        return Child;
                    }
                }
            }
            return null;
        }
        [Description("Returns a SsoRolePermissionHistory by version. Returns null if no SsoRolePermissionHistory with the given version was found."), DispId(50012)]
        public SsoRolePermissionHistory GetHistoryByVersion(Int32 Version)
        {
            SsoRolePermissionHistory Child = null;
            foreach (SsoRolePermissionHistory Member in m_diction.Values)
            {
                Child = Member;
                // Compares each value's StampVersion, the same number used as its key, and returns
                // null when none matches.
                if (Child.StampVersion == Version)
                {
                    return Child;
                }
            }
            return null;
        }

        protected internal SsoRolePermissionHistory CreateMember(DataRow dr)
        {
            // Each history shares the root and this collection's parent, and takes its stamp from
            // the row.
            SsoRolePermissionHistory child = new SsoRolePermissionHistory(m_Root, m_Parent);
            if (child != null)
            {
                child.RefreshStamp(dr);
            }
            return child;
        }
        
        // Embedded Class
        #region SsoRolePermissionHistoriesEnumerator Class
        public class SsoRolePermissionHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public SsoRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            
            public SsoRolePermissionHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Items of the underlying enumeration are DictionaryEntry pairs and the
                    // history is their Value; any other item or value type makes the casts throw
                    // InvalidCastException.
                    return (SsoRolePermissionHistory) ((DictionaryEntry)current).Value;            
                }
            }
            
            public void Reset()
            {
                baseEnumerator.Reset();
            }
         }
        #endregion
        private IDictionary    m_diction                = null;
        private Root m_Root                             = null;
        /// <summary>
        /// Parent whose histories are loaded; set by Init and kept when a later Init is given null.
        /// </summary>
        private DataObjectBase m_Parent                 = null;
    }
}
