/*
 * Provides two history types. ProjectUserSettingHistories is a dictionary of history entries for
 * one parent object, keyed by each entry's StampVersion. Init records the root and parent and,
 * when the dictionary is empty, asks the root's data layer for history rows using the parent's
 * object type and upper-case ID. Each row becomes an entry through the factory and RefreshStamp.
 * Lookups by position, stamp time or version walk a typed enumerator in hashtable order.
 * ProjectUserPermissionHistory is a HistoryBase with four Guid columns; each getter calls
 * GetMembers first when Loaded is false.
 */
using AlnoLix.ServerAPI.Serialize;
using AlnoLix.Tools;
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml.Serialization;

namespace AlnoLix.Tree
{
    public class ProjectUserSettingHistories : System.Collections.DictionaryBase
    {
        /// <summary>
        /// Points at this instance as an IDictionary, so adds and lookups go through the hashtable
        /// kept by DictionaryBase.
        /// </summary>
        private System.Collections.IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
        internal ProjectUserSettingHistories()
        {
            m_diction = this;
        }
        /// <summary>
        /// Keys are added as StampVersion values. A long outside the int range returns false
        /// without a lookup; an in-range value is cast and looked up as a boxed int.
        /// </summary>
        public bool Contains(long key)
        {
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        /// <summary>
        /// This method hides DictionaryBase.Clear and has an empty body, so calling it through this
        /// type leaves every entry in place.
        /// </summary>
        public void Clear()
        {
        }
        /// <summary>
        /// A null Parent keeps any earlier parent. Loading happens only when the collection is
        /// empty, so a second Init on a filled collection does not query again.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            this.InitializeCollection();
        }
        protected virtual bool InitializeCollection()
        {
            if (this.Count == 0)
            {
                this.GetMembers();
                return true;
            }
            return false;
        }
        /// <summary>
        /// Rows for which the factory returns null are skipped. Two rows with the same StampVersion
        /// make the hashtable Add throw ArgumentException, which propagates out of Init.
        /// </summary>
        private void GetMembers()
        {
            try
            {
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    ProjectUserSettingHistory member = CreateMember(dr);
                    if (member != null)
                    {
                        AddMemberToCollection(member);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        internal void AddMemberToCollection(ProjectUserSettingHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Returns a reference to a DataObject on a specific position or null.
        /// </summary>
        /// <seealso cref="ProjectUserSettingHistory"/>
        public ProjectUserSettingHistory this[int index]
        {
            get
            {
                int i = -1;
                ProjectUserSettingHistory ReturnValue = null;

                ProjectUserSettingHistoriesEnumerator myEnumerator = this.GetEnumerator();
                while (myEnumerator.MoveNext())
                {
                    i++;
                    ReturnValue = myEnumerator.Current;
                    if (i == index)
                    {
                        return ReturnValue;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Unwraps each DictionaryEntry and casts its Value, so only ProjectUserSettingHistory
        /// values may be stored.
        /// </summary>
        public class ProjectUserSettingHistoriesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public ProjectUserSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public ProjectUserSettingHistory Current
            {
                get
                {
                    object vDictionaryEntry = this.baseEnumerator.Current;
                    return (ProjectUserSettingHistory)(((System.Collections.DictionaryEntry)vDictionaryEntry).Value);
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }

        private ProjectUserSettingHistoriesEnumerator GetEnumerator()
        {
            return new ProjectUserSettingHistoriesEnumerator(base.GetEnumerator());
        }


        /// <summary>
        /// Returns a database type list instance on a specific position.
        /// </summary>
        /// <seealso cref="ProjectUserSettingHistory"/>
        public ProjectUserSettingHistory this[DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }
        /// <summary>
        /// DateTime.Equals compares ticks, so only an exact match to the stored StampTime is found;
        /// the first match in enumeration order wins.
        /// </summary>
        private ProjectUserSettingHistory TimeStamp(DateTime TimeStamp)
        {
            ProjectUserSettingHistory ReturnValue = null;

            ProjectUserSettingHistoriesEnumerator myEnumerator = this.GetEnumerator();
            while (myEnumerator.MoveNext())
            {
                ReturnValue = myEnumerator.Current;
                if (ReturnValue != null )
                {
                    if (ReturnValue.StampTime.Equals(TimeStamp))
                    {
                        return ReturnValue;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Scans the values rather than using the key, comparing StampVersion with the given
        /// version; no match gives null.
        /// </summary>
        public ProjectUserSettingHistory GetHistoryByVersion(int Version)
        {
            ProjectUserSettingHistory ReturnValue = null;

            ProjectUserSettingHistoriesEnumerator myEnumerator = this.GetEnumerator();
            while (myEnumerator.MoveNext())
            {
                ReturnValue = myEnumerator.Current;
                if (ReturnValue.StampVersion == Version)
                {
                    return ReturnValue;
                }
            }
            return null;
        }
        /// <summary>
        /// The factory gets the root and this collection's parent. Only the stamp data is loaded
        /// from the row, through RefreshStamp.
        /// </summary>
        protected internal ProjectUserSettingHistory CreateMember(DataRow dr)
        {
            ProjectUserSettingHistory ReturnValue = m_Root.Factory.CreateProjectUserSettingHistory(m_Root, m_Parent);
            if (ReturnValue != null)
            {
                ReturnValue.RefreshStamp(dr);
            }
            return ReturnValue;
        }
    }


    public class ProjectUserPermissionHistory : HistoryBase
    {
        #region Attributes
        //Private variable for the ID Database column
        private Guid m_ID;
        //Private variable for the IDPermission Database column
        private Guid m_IDPermission;
        //Private variable for the IDAuthorizationObject Database column
        private Guid m_IDAuthorizationObject;
        //Private variable for the IDProjectOrModel Database column
        private Guid m_IDProjectOrModel;
        #endregion
        #region Constructors
        internal ProjectUserPermissionHistory(DataObjectBase Parent) : base(Parent)
        {
        }
        #endregion
        #region Persistence
        /// <summary>
        /// Columns are read by literal name, and the raw cell objects are passed straight to
        /// DWConvertion.ToGuid.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
            m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
            m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
        }
        #endregion
        #region object members
        /// <summary>
        /// Each getter triggers GetMembers while Loaded is false, so the first read of any column
        /// may query the database.
        /// </summary>
        public System.Guid ID
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
        public System.Guid IDPermission
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDPermission;
            }
        }
        public System.Guid IDAuthorizationObject
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDAuthorizationObject;
            }
        }
        public System.Guid IDProjectOrModel
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDProjectOrModel;
            }
        }
        #endregion
    }
}
