using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Data;
using System.ComponentModel;
using AlnoLix.ServerAPI.Cache;
using AlnoLix.Tools.ACL;
namespace FendeZo
{
    #region Implementation of ComHistoryList
    /// <summary>
    /// The history collection object for data type AleaRolePermission
    /// </summary>
    [ComVisible(true), Description("The history collection object for data type AleaRolePermission")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Guid("d70069f3-bc14-4a04-aa7b-fa67d484bd30")]
    public class AleaRolePermissionHistories : System.Collections.DictionaryBase
     {
        #region Enumeration class

        /// <summary>
        /// Typed wrapper over the DictionaryBase enumerator so COM clients see history objects
        /// instead of DictionaryEntry pairs.
        /// </summary>
        public class AleaRolePermissionHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public AleaRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return(baseEnumerator.MoveNext());
            }

            public AleaRolePermissionHistory Current
            {
                get 
                {
                    object obj = baseEnumerator.Current;
                    // The base enumerator yields DictionaryEntry values; the history object is the
                    // Value, the key is its StampVersion.
                    return (AleaRolePermissionHistory)((DictionaryEntry)obj).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }

        #endregion

        #region Class internal data

        /// <summary>
        /// Points at this same instance, so calls through it reach the IDictionary members that
        /// DictionaryBase implements explicitly.
        /// </summary>
        System.Collections.IDictionary m_diction;
        /// <summary>
        /// internal da object
        /// </summary>
        Root m_Root;

        /// <summary>
        /// Stays null until Init is called with a non-null parent; GetMembers dereferences it, so
        /// loading before Init throws.
        /// </summary>
        DataObjectBase m_Parent;
        #endregion

        
        internal AleaRolePermissionHistories(Root root)
        {
            m_diction = this;
            m_Root = root;
        }

        /// <summary>
        /// Tests if the member with the long/Key key is contained in this collection.
        /// </summary>
        [ComVisible(true), DispId(50000), Description("Tests if the member with the long/Key key is contained in this collection.")]
        public bool Contains(long key)
        {
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        /// <summary>
        /// This method is empty and does nothing. It prevents from being executed.
        /// </summary>
        [ComVisible(true), DispId(50001), Description("This method is empty and does nothing. It prevents from being executed.")]
        public new void Clear()
        {
            //do nothing purposely, the override command prevents the collection
            //from being cleared
        }

        /// <summary>
        /// Init the collection with the object related to the parent only
        /// </summary>
        /// <param name="Parent">The object this collection belongs to</param>
        [ComVisible(true), DispId(50002), Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // A null parent keeps any parent set by an earlier call rather than clearing it.
                if (Parent != null)
                    m_Parent = Parent;
                this.InitializeCollection();
            }
            catch (System.Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Autoload of capsuled members
        /// </summary>
        protected virtual bool InitializeCollection()
        {
            // Loads only into an empty collection, so a second Init does not add the same versions
            // again, which would throw on the duplicate key.
            if (this.Count == 0)
            {
                this.GetMembers();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Create all members and add them to the collection.
        /// </summary>
        private void GetMembers()
        {
            try
            {
                // The parent identification is upper-cased before the lookup, so history rows are
                // matched against the upper-case form of the id.
                DataTable dataTable = this.m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                AleaRolePermissionHistory member;
                foreach (DataRow dr in dataTable.Rows)
                {
                    member = CreateMember(dr);
                    if (member != null)
                        AddMemberToCollection(member);
                }
            }
            catch (System.Exception ex)
            {
                // Rethrowing with throw(ex) resets the stack trace; Init then wraps the exception
                // in COMTreeException.
                throw (ex);
            }
        }

        /// <summary>
        /// add a member to the member collection
        /// </summary>
        internal void AddMemberToCollection(AleaRolePermissionHistory Obj)
        {
            // Keyed by StampVersion, so two rows with the same version make Add throw and stop the
            // load part way through.
            m_diction.Add(Obj.StampVersion,Obj);
        }

        /// <summary>
        /// Returns a AleaRolePermissionHistory by index. Returns null if no AleaRolePermissionHistory with the given index was found.
        /// </summary>
        [ComVisible(true), DispId(50010), Description("Returns a AleaRolePermissionHistory by index. Returns null if no AleaRolePermissionHistory with the given index was found.")]
        public AleaRolePermissionHistory Item(int index)
        {
            // Index is zero-based and follows dictionary enumeration order, not version or time
            // order; a negative or too large index returns null.
            int pos = -1;
            AleaRolePermissionHistory collObj = null;
            AleaRolePermissionHistories.AleaRolePermissionHistoriesEnumerator iter =  GetEnumerator();
            while (iter.MoveNext())
            {
                pos++;
                collObj = iter.Current;
                if (pos == index)
                    return collObj;
            }
            return null;
        }

        private AleaRolePermissionHistories.AleaRolePermissionHistoriesEnumerator GetEnumerator()
        {
            return new AleaRolePermissionHistories.AleaRolePermissionHistoriesEnumerator(base.GetEnumerator() );
        }

        /// <summary>
        /// Returns a AleaRolePermissionHistory by time stamp.Returns null if no AleaRolePermissionHistory with the correct timestamp was found.
        /// </summary>
        [ComVisible(true), DispId(50011), Description("Returns a AleaRolePermissionHistory by time stamp.Returns null if no AleaRolePermissionHistory with the correct timestamp was found.")]
        public AleaRolePermissionHistory ItemByTime(DateTime Index)
        {
            return this.TimeStamp(Index);
        }

        /// <summary>
        /// Uses exact DateTime equality, so the time must match to the tick; the first match in
        /// enumeration order wins.
        /// </summary>
        private  AleaRolePermissionHistory TimeStamp(DateTime TimeStamp)
        {
            AleaRolePermissionHistory collObj = null;
            AleaRolePermissionHistories.AleaRolePermissionHistoriesEnumerator iter =  GetEnumerator();
            while (iter.MoveNext())
            {
                collObj = iter.Current;
                if (collObj != null)
                    if (collObj.StampTime.Equals(TimeStamp))
                        return collObj;
            }
            return null;
        }

        /// <summary>
        /// Returns a AleaRolePermissionHistory by version. Returns null if no AleaRolePermissionHistory with the given version was found.
        /// </summary>
        /// <param name="Version">The version to search</param>
        [ComVisible(true), DispId(50012), Description("Returns a AleaRolePermissionHistory by version. Returns null if no AleaRolePermissionHistory with the given version was found.")]
        public AleaRolePermissionHistory GetHistoryByVersion(int Version)
        {
            AleaRolePermissionHistory collObj = null;
            AleaRolePermissionHistories.AleaRolePermissionHistoriesEnumerator iter =  GetEnumerator();
            while (iter.MoveNext())
            {
                collObj = iter.Current;
                // No null check here, unlike TimeStamp; the collection never stores null because
                // GetMembers filters it out.
                if (collObj.StampVersion == Version)
                    return collObj;
            }
            return null;
        }

        protected internal AleaRolePermissionHistory CreateMember(DataRow dr)
        {
            AleaRolePermissionHistory MyObj = new AleaRolePermissionHistory(m_Root, m_Parent);
            if (MyObj != null)
            {
                // Only the stamp data is read from the row; the member fields are filled later by
                // the history object itself.
                MyObj.RefreshStamp(dr);
            }
            return MyObj;
        }
    }
    #endregion
}
