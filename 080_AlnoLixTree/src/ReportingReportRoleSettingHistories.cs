/*
 * Holds read-only history snapshots of report-role-setting rows, together with a collection of
 * them keyed by StampVersion. Init records the root and parent and fills the collection only while
 * it is empty. GetMembers fetches the history ID rows for the parent's object type and upper-case
 * identification, and CreateMember builds each snapshot through the factory and stamps it from its
 * row. The snapshot's own field values load on demand through each property getter. Lookups by
 * position, time stamp and version all walk the dictionary's enumerator in sequence.
 */
using System;
using System.Data;
using System.Xml.XPath;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.History;
using AlnoLix.ServerAPI.History.Interfaces;


namespace AlnoLix.Tree
{
    public class ReportingReportRoleSettingHistory : HistoryBase
    {
        
        private Guid m_ID;
        private Guid m_IDFolderReport;
        private Guid m_IDReportingRole;
        private Guid m_IDSetting;
        private String m_Value;
        
        internal ReportingReportRoleSettingHistory(DataObjectBase Parent)
          :  base(Parent)
        {}
        
        /// <summary>
        /// Fills the snapshot from a history row. The ID columns go through DWConvertion.ToGuid,
        /// and a DBNull Value becomes null instead of throwing on the string cast.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            m_IDFolderReport = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDFolderReport"]);
            m_IDReportingRole = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDReportingRole"]);
            m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
            if( !(dr["Value"] is System.DBNull) )
                m_Value = (String)dr["Value"];
            else
                m_Value = null;
            
        }
        
        /// <summary>
        /// Each getter calls GetMembers first while Loaded is false, so the first property read
        /// triggers the load of the member values.
        /// </summary>
        public Guid ID 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_ID;
            }
        }
        
        public Guid IDFolderReport 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_IDFolderReport;
            }
        }
        
        public Guid IDReportingRole 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_IDReportingRole;
            }
        }
        
        public Guid IDSetting 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_IDSetting;
            }
        }
        
        public String Value 
        {
            get 
            {
                if (!Loaded)
                    GetMembers();
                return m_Value;
            }
        }
    }
    
    public class ReportingReportRoleSettingHistories : DictionaryBase 
    {
        #region Variables
        /// <summary>
        /// Points at this instance viewed as IDictionary, so Add and Contains go through
        /// DictionaryBase's non-generic interface and its inner hashtable.
        /// </summary>
        private IDictionary m_diction;
        private Tree.Root m_Root;
        private DataObjectBase m_Parent;
        #endregion



        #region singleton methods

        internal ReportingReportRoleSettingHistories()
        {
            m_diction = this;
        }



        /// <summary>
        /// The range check comes before the cast, so a key such as 2147483648 returns false instead
        /// of being truncated to a different int.
        /// </summary>
        public bool Contains(long key)
        {
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }


        /// <summary>
        /// DictionaryBase.Clear is not virtual, so this empty method hides it: calling Clear
        /// through this type leaves every entry in place, while a call through a DictionaryBase
        /// reference still runs the base clear.
        /// </summary>
        public void Clear()
        {
        }

        
        /// <summary>
        /// A null Parent keeps whatever parent was set before. The load runs only while the
        /// collection is empty, so calling Init again on a filled collection does not reload it.
        /// </summary>
        public void Init(Tree.Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if(Parent != null)
                m_Parent = Parent;
            InitializeCollection();
        }
        /// <summary>
        /// Returns true when a load was attempted (Count was 0) and false when members were already
        /// present.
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
        /// <summary>
        /// Each returned row becomes one snapshot keyed by its StampVersion, and rows for which the
        /// factory yields null are skipped.
        /// </summary>
        private void GetMembers()
        {
            try 
            {
                System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
            
                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    ReportingReportRoleSettingHistory member = CreateMember(dr);
                    if (member != null)
                    {
                        AddMemberToCollection(member);
                    }
                }
            }
            catch(Exception exp)
            {
                 throw exp;
            }
        }

        /// <summary>
        /// The inner hashtable refuses duplicate keys, so two rows with the same StampVersion make
        /// Add throw ArgumentException.
        /// </summary>
        internal void AddMemberToCollection(ReportingReportRoleSettingHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
    
        /// <summary>
        /// Positions follow the hashtable's enumeration order, not the load order or the version
        /// order. An index past the end, or a negative one, returns null after a full scan.
        /// </summary>
        public ReportingReportRoleSettingHistory this[int index]
        {
            get
            {
                Int32 i = -1;
                ReportingReportRoleSettingHistory m = null;
                ReportingReportRoleSettingHistoriesEnumerator en = GetEnumerator();
                while (en.MoveNext())
                {
                    i++;
                    m = en.Current;
                    if (i == index)
                        return m;
                }
                return null;
            }
        }

       
        private ReportingReportRoleSettingHistoriesEnumerator GetEnumerator()
        {
            return new ReportingReportRoleSettingHistoriesEnumerator(base.GetEnumerator());
        }
       
        public ReportingReportRoleSettingHistory this[DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }
        /// <summary>
        /// Returns the first snapshot whose StampTime is exactly equal to the given value, or null;
        /// values that are close but not equal do not match.
        /// </summary>
        private ReportingReportRoleSettingHistory TimeStamp(DateTime TimeStamp)
        {
            ReportingReportRoleSettingHistory m = null;
            ReportingReportRoleSettingHistoriesEnumerator en = GetEnumerator();
            while (en.MoveNext())
            {
                m = en.Current;
                if (m!= null)
                {
                    if (m.StampTime.Equals(TimeStamp))
                    {
                        return m;
                    }
                }
            }        
            return null;
        }
        /// <summary>
        /// Scans the entries one by one and returns the first snapshot with the given version, or
        /// null when none matches.
        /// </summary>
        public ReportingReportRoleSettingHistory GetHistoryByVersion(int Version)
        {
            ReportingReportRoleSettingHistory m = null;
            ReportingReportRoleSettingHistoriesEnumerator en = GetEnumerator();
            while (en.MoveNext())
            {
                m = en.Current;
                if(m.StampVersion == Version)
                {
                    return m;
                }
            }
            return null;
        }
        #endregion

        #region factory
        /// <summary>
        /// Only the stamp data comes from the row at this point; the snapshot's member fields are
        /// loaded later by its getters.
        /// </summary>
        protected internal ReportingReportRoleSettingHistory CreateMember(System.Data.DataRow dr)
        {

            ReportingReportRoleSettingHistory retVal =
                m_Root.Factory.CreateReportingReportRoleSettingHistory(m_Root, m_Parent);
            if (retVal != null)
            {
                retVal.RefreshStamp(dr);
            }
            return retVal;
        }

        /// <summary>
        /// Unwraps each DictionaryEntry from the base enumerator and returns its Value cast to a
        /// snapshot.
        /// </summary>
        public class ReportingReportRoleSettingHistoriesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public ReportingReportRoleSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ReportingReportRoleSettingHistory Current
            {
                get
                {
                    Object current = baseEnumerator.Current;
                    return (ReportingReportRoleSettingHistory)((DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion
    }
}
