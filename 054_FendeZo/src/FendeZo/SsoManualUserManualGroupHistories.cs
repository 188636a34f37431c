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
    /// The history collection object for data type SsoManualUserManualGroup
    /// </summary>
    [Guid("2fc1f28e-e3d2-407a-b2af-d2486e4c1ab3")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true), Description("The history collection object for data type SsoManualUserManualGroup")]
    public class SsoManualUserManualGroupHistories : System.Collections.DictionaryBase
     {
        #region Enumeration class

        /// <summary>
        /// Typed wrapper over the DictionaryBase enumerator so COM clients get history objects
        /// instead of DictionaryEntry pairs.
        /// </summary>
        public class SsoManualUserManualGroupHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public SsoManualUserManualGroupHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return(baseEnumerator.MoveNext());
            }

            public SsoManualUserManualGroupHistory Current
            {
                get 
                {
                    object obj = baseEnumerator.Current;
                    // Each entry is a DictionaryEntry whose Value is the history object; its key
                    // is the StampVersion.
                    return (SsoManualUserManualGroupHistory)((DictionaryEntry)obj).Value;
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
        /// Refers to this instance so the explicit IDictionary members of DictionaryBase can be
        /// called.
        /// </summary>
        System.Collections.IDictionary m_diction;
        /// <summary>
        /// internal da object
        /// </summary>
        Root m_Root;

        /// <summary>
        /// Null until Init receives a non-null parent; GetMembers dereferences it and fails before
        /// that.
        /// </summary>
        DataObjectBase m_Parent;
        #endregion

        
        internal SsoManualUserManualGroupHistories(Root root)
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
                // A null parent leaves a previously set parent in place.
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
            // Loads only when empty, so a repeated Init does not re-add versions and hit a
            // duplicate key.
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
                // The parent id is upper-cased so history rows are matched on the upper-case form.
                DataTable dataTable = this.m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                SsoManualUserManualGroupHistory member;
                foreach (DataRow dr in dataTable.Rows)
                {
                    member = CreateMember(dr);
                    if (member != null)
                        AddMemberToCollection(member);
                }
            }
            catch (System.Exception ex)
            {
                // throw(ex) resets the stack trace; Init wraps the error in COMTreeException.
                throw (ex);
            }
        }

        /// <summary>
        /// add a member to the member collection
        /// </summary>
        internal void AddMemberToCollection(SsoManualUserManualGroupHistory Obj)
        {
            // StampVersion is the key, so a repeated version makes Add throw and leaves the load
            // incomplete.
            m_diction.Add(Obj.StampVersion,Obj);
        }

        /// <summary>
        /// Returns a SsoManualUserManualGroupHistory by index. Returns null if no SsoManualUserManualGroupHistory with the given index was found.
        /// </summary>
        [ComVisible(true), DispId(50010), Description("Returns a SsoManualUserManualGroupHistory by index. Returns null if no SsoManualUserManualGroupHistory with the given index was found.")]
        public SsoManualUserManualGroupHistory Item(int index)
        {
            // Zero-based position in dictionary enumeration order, not sorted by version or time;
            // out of range gives null.
            int pos = -1;
            SsoManualUserManualGroupHistory collObj = null;
            SsoManualUserManualGroupHistories.SsoManualUserManualGroupHistoriesEnumerator iter =  GetEnumerator();
            while (iter.MoveNext())
            {
                pos++;
                collObj = iter.Current;
                if (pos == index)
                    return collObj;
            }
            return null;
        }

        private SsoManualUserManualGroupHistories.SsoManualUserManualGroupHistoriesEnumerator GetEnumerator()
        {
            return new SsoManualUserManualGroupHistories.SsoManualUserManualGroupHistoriesEnumerator(base.GetEnumerator() );
        }

        /// <summary>
        /// Returns a SsoManualUserManualGroupHistory by time stamp.Returns null if no SsoManualUserManualGroupHistory with the correct timestamp was found.
        /// </summary>
        [ComVisible(true), DispId(50011), Description("Returns a SsoManualUserManualGroupHistory by time stamp.Returns null if no SsoManualUserManualGroupHistory with the correct timestamp was found.")]
        public SsoManualUserManualGroupHistory ItemByTime(DateTime Index)
        {
            return this.TimeStamp(Index);
        }

        /// <summary>
        /// Exact DateTime equality to the tick; the first match in enumeration order is returned.
        /// </summary>
        private  SsoManualUserManualGroupHistory TimeStamp(DateTime TimeStamp)
        {
            SsoManualUserManualGroupHistory collObj = null;
            SsoManualUserManualGroupHistories.SsoManualUserManualGroupHistoriesEnumerator iter =  GetEnumerator();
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
        /// Returns a SsoManualUserManualGroupHistory by version. Returns null if no SsoManualUserManualGroupHistory with the given version was found.
        /// </summary>
        /// <param name="Version">The version to search</param>
        [ComVisible(true), DispId(50012), Description("Returns a SsoManualUserManualGroupHistory by version. Returns null if no SsoManualUserManualGroupHistory with the given version was found.")]
        public SsoManualUserManualGroupHistory GetHistoryByVersion(int Version)
        {
            SsoManualUserManualGroupHistory collObj = null;
            SsoManualUserManualGroupHistories.SsoManualUserManualGroupHistoriesEnumerator iter =  GetEnumerator();
            while (iter.MoveNext())
            {
                collObj = iter.Current;
                // Needs no null check since GetMembers never adds a null member.
                if (collObj.StampVersion == Version)
                    return collObj;
            }
            return null;
        }

        protected internal SsoManualUserManualGroupHistory CreateMember(DataRow dr)
        {
            SsoManualUserManualGroupHistory MyObj = new SsoManualUserManualGroupHistory(m_Root, m_Parent);
            if (MyObj != null)
            {
                // Only the stamp is read here; member fields are loaded later on first access.
                MyObj.RefreshStamp(dr);
            }
            return MyObj;
        }
    }
    #endregion
}
