/*
 * Holds the stored history versions of one parent data object and exposes them to COM callers.
 * Init records the parent. While the collection is still empty, GetMembers asks
 * Root.Data.SelectHistoryIDs for the rows that match the parent's object type and upper-cased
 * identification. Each row becomes a history object through CreateMember and is stored under its
 * StampVersion. Item, ItemByTime and GetHistoryByVersion walk the stored values through the nested
 * enumerator. The same file also defines AleaRolePermissionHistory, a history record whose GUID
 * properties load on their first read.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;

using AlnoLix.ServerAPI;
using AlnoLix.Tools;

using System.Collections;
using System.ComponentModel;

namespace FendeZo
{
    #region AleaRole
    [ComVisible(true)]
    [Guid("d85d7b46-9dfe-46d5-a752-cabaedc55865")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("The history collection object for data type AuthorizationObjectRepositoryRole")]
    public class AuthorizationObjectRepositoryRoleHistories : DictionaryBase
    {
        #region localdeclarations

        /// <summary>
        /// Points at this same instance. DictionaryBase implements IDictionary.Add and
        /// IDictionary.Contains explicitly, so this field is how those members are reached.
        /// </summary>
        private IDictionary m_diction;
        /// <summary>
        /// Root handed to every history made in CreateMember; its Data member runs the history
        /// query in GetMembers.
        /// </summary>
        private Root m_Root;
        /// <summary>
        /// Set only by Init and read by GetMembers and CreateMember, so Init must have received a
        /// non-null parent at least once before anything loads.
        /// </summary>
        private DataObjectBase m_Parent;

        #endregion	// localdeclarations

        #region Constructor

        internal AuthorizationObjectRepositoryRoleHistories(Root root)
        {
            m_diction = this;
            m_Root = root;
        }

        #endregion

        #region Implementation of the Dictionary for anonymous using
        [DispId(50000)]
        [Description("Tests if the member with the long/Key key is contained in this collection.")]
        public bool Contains(long key)
        {
            // Keys are int stamp versions, so a long key is looked up as the matching int key.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        /// <summary>
        /// Hides DictionaryBase.Clear with an empty body, so calls made through this type keep
        /// every loaded version and Count stays above zero.
        /// </summary>
        [DispId(50001)]
        [Description("This method is empty and does nothing. It prevents from being executed.")]
        public new void Clear()
        {

        }

        [DispId(50002)]
        [Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // A null Parent keeps the parent set earlier instead of clearing it.
                if (Parent != null)
                    m_Parent = Parent;

                // Any failure of the load, including one where no parent was ever set, reaches the
                // caller as COMTreeException.
                this.InitializeCollection();
            }
            catch (Exception e)
            { throw new COMTreeException(e); }
        }

        protected virtual bool InitializeCollection()
        {
            // Loads only when Count is 0 and reports whether it did. A parent whose query returns
            // no rows leaves the collection empty, so every later Init queries again.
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
                // The parent's identification is passed as its upper-cased string form.
                DataTable result = m_Root.Data.SelectHistoryIDs
                        (
                        m_Parent.ObjectType(),
                        m_Parent.Identification().ToString().ToUpper()
                        );

                AuthorizationObjectRepositoryRoleHistory ch;
                foreach (DataRow row in result.Rows)
                {
                    ch = CreateMember(row);
                    if (ch != null)
                        this.AddMemberToCollection(ch);
                }
            }
            catch (System.Exception e)
            {
                throw e;
            }
        }

        internal void AddMemberToCollection(AuthorizationObjectRepositoryRoleHistory Obj)
        {
            // Keyed by StampVersion. A second history with the same version makes the inner
            // Hashtable throw ArgumentException, which ends GetMembers partway through.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        [DispId(50010)]
        [Description("Returns a AuthorizationObjectRepositoryRoleHistory by index. Returns null if no AuthorizationObjectRepositoryRoleHistory with the given index was found.")]
        public AuthorizationObjectRepositoryRoleHistory Item(int index)
        {
            // Starting at -1 makes the first value visited index 0. Index 2 returns the third
            // value; a negative index, or one at or beyond Count, returns null. The order is the
            // Hashtable's enumeration order, not version order.
            int count = -1;
            AuthorizationObjectRepositoryRoleHistory item = null;
            AuthorizationObjectRepositoryRoleHistoriesEnumerator iter = GetEnumerator();
            while (iter.MoveNext())
            {
                ++count;
                item = iter.Current;
                if (count == index)
                    return item;
            }
            return null;
        }

        private AuthorizationObjectRepositoryRoleHistoriesEnumerator GetEnumerator()
        {
            // The base enumerator yields DictionaryEntry pairs; the wrapper hands out their values
            // as histories.
            return new AuthorizationObjectRepositoryRoleHistoriesEnumerator(base.GetEnumerator());
        }

        [DispId(50011)]
        [Description("Returns a AuthorizationObjectRepositoryRoleHistory by time stamp.Returns null if no AuthorizationObjectRepositoryRoleHistory with the correct timestamp was found.")]
        public AuthorizationObjectRepositoryRoleHistory ItemByTime(DateTime Index)
        {
            return this.TimeStamp(Index);
        }

        private AuthorizationObjectRepositoryRoleHistory TimeStamp(System.DateTime TimeStamp)
        {
            AuthorizationObjectRepositoryRoleHistory item = null;
            AuthorizationObjectRepositoryRoleHistoriesEnumerator iter = GetEnumerator();
            while (iter.MoveNext())
            {
                item = iter.Current;
                // DateTime.Equals needs an exact tick match, so a time one tick away finds
                // nothing. The first match in enumeration order wins.
                if (item != null)
                    if (item.StampTime.Equals(TimeStamp))
                        return item;
            }
            return null;
        }

        [DispId(50012)]
        [Description("Returns a AuthorizationObjectRepositoryRoleHistory by version. Returns null if no AuthorizationObjectRepositoryRoleHistory with the given version was found.")]
        public AuthorizationObjectRepositoryRoleHistory GetHistoryByVersion(int Version)
        {
            // Scans the values instead of using the key lookup and returns the first history whose
            // StampVersion equals Version.
            AuthorizationObjectRepositoryRoleHistory item = null;
            AuthorizationObjectRepositoryRoleHistoriesEnumerator iter = GetEnumerator();
            while (iter.MoveNext())
            {
                item = iter.Current;
                if (item.StampVersion == Version)
                    return item;
            }
            return null;
        }

        protected internal AuthorizationObjectRepositoryRoleHistory CreateMember(System.Data.DataRow dr)
        {
            // Each history shares the collection's root and parent; RefreshStamp then fills its
            // stamp data from the row.
            AuthorizationObjectRepositoryRoleHistory Obj = new AuthorizationObjectRepositoryRoleHistory(m_Root, m_Parent);

            if (Obj != null)
                Obj.RefreshStamp(dr);

            return Obj;

        }

        #endregion	// Implementation of the Dictionary

        #region Class member enumerator

        public class AuthorizationObjectRepositoryRoleHistoriesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public AuthorizationObjectRepositoryRoleHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public AuthorizationObjectRepositoryRoleHistory Current
            {
                get
                {
                    // Each item of the base enumerator is a DictionaryEntry, so it is unboxed and
                    // its Value is cast to the history type.
                    object myObj = this.baseEnumerator.Current;
                    return (AuthorizationObjectRepositoryRoleHistory)((DictionaryEntry)myObj).Value;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
        #endregion	//Class member enumerator


    }

    #endregion AleaRole

    #region AleaRolePermission

    [ComVisible(true)]
    [Guid("5946dd35-cf7f-40f1-b0e9-126a7c5128b6")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("AleaRolePermissionHistory containing an old version of AleaRolePermission ")]
    public class AleaRolePermissionHistory : HistoryBase
    {
        #region localdeclarations

        /// <summary>
        /// Filled only by RefreshMember and read by the properties below.
        /// </summary>
        private System.Guid m_ID;
        private System.Guid m_IDRole;
        private System.Guid m_IDPermission;
        #endregion	// localdeclarations

        internal AleaRolePermissionHistory(Root root, DataObjectBase Parent)
            :
            base(root, Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            // All three columns go through DWConvertion.ToGuid; the property getters return them
            // as strings.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
            m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
        }

        [DispId(100)]
        [Description("ID of the object")]
        public string ID
        {
            get
            {
                try
                {
                    // Each read checks Loaded and calls GetMembers while it is false, so the
                    // fields are filled before they are returned.
                    if (!Loaded)
                        GetMembers();

                    // Guid.ToString gives the hyphenated 36-character form.
                    return this.m_ID.ToString();
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(110)]
        [Description("Referenced ID of the application or model role")]
        public string IDRole
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    return this.m_IDRole.ToString();
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(120)]
        [Description("Referenced ID of the permission")]
        public string IDPermission
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    return this.m_IDPermission.ToString();
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }



    }
    #endregion AleaRolePermission

}
