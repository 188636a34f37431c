/*
 * Holds the stored history versions of one parent object in a DictionaryBase, keyed by
 * StampVersion. Init records the root and parent and, only while the collection is empty, fetches
 * the history rows for the parent's object type and upper-case id from Root.Data. Each row becomes
 * a member through the factory and RefreshStamp. Lookups by position, by stamp time and by version
 * are linear scans over the enumerator.
 */
using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools.String;


namespace AlnoLix.Tree
{
    /// <summary>
    /// Collection of ReportingBookFolderRoleSettingHistory objects. 
    /// </summary>
    public class ReportingBookFolderRoleSettingHistories : DictionaryBase
    {
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        internal ReportingBookFolderRoleSettingHistories()
        {
            // m_diction is this instance seen through its IDictionary interface, so adds and
            // lookups land in DictionaryBase's own table.
            m_diction = this;
        }
        ///<summary>
        /// Returns true if the collection contains an item with the specified key. 
        /// Contains is very fast and does not force the collection to load. 
        ///</summary>
        public bool Contains(long key)
        {
            // A key outside the Int32 range gives false at once; any other key is looked up boxed
            // as int, so it only matches keys stored as int.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        public void Clear()
        {
        }

        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            // A null Parent keeps the previous one, and a populated collection is not reloaded
            // even when Parent changes.
            if (Parent != null) m_Parent = Parent;
            InitializeCollection();
        }

        protected virtual bool InitializeCollection()
        {
            if (this.Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Get members, and add to collection.
        /// </summary>
        private void GetMembers()
        {
            try
            {
                // Needs Init to have set the root and parent first; the parent's type and id
                // select the rows.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                ReportingBookFolderRoleSettingHistory history;
                foreach (DataRow row in dt.Rows)
                {
                    history = CreateMember(row);
                    if (history != null) AddMemberToCollection(history);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        internal void AddMemberToCollection(ReportingBookFolderRoleSettingHistory Obj)
        {
            // Two rows with the same StampVersion make this Add throw, because dictionary keys
            // must be unique.
            m_diction.Add(Obj.StampVersion, Obj);
        }


        /// <summary>
        /// Return the n-th member of the collection
        /// </summary>					
        public ReportingBookFolderRoleSettingHistory this[int index]
        {
            // Positions follow the enumeration order of the underlying hashtable, which is not
            // sorted by version, so index 0 is not necessarily the oldest.
            get
            {
                int count = -1;
                ReportingBookFolderRoleSettingHistory member = null;
                ReportingBookFolderRoleSettingHistoriesEnumerator Enumerator = this.GetEnumerator();

                while (Enumerator.MoveNext())
                {
                    count++;
                    member = Enumerator.Current;

                    if (count == index) return member;
                }
                return null;
            }
        }

		#region GetEnumerator
		private ReportingBookFolderRoleSettingHistoriesEnumerator GetEnumerator()
		{			
			return new ReportingBookFolderRoleSettingHistoriesEnumerator(base.GetEnumerator());
		}		
		
		/// <summary>
		/// Define Enumerator 
		/// </summary>
		public class ReportingBookFolderRoleSettingHistoriesEnumerator
		{
			IEnumerator baseEnumerator;
			public ReportingBookFolderRoleSettingHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ReportingBookFolderRoleSettingHistory Current
			{
				get
				{
					object current =baseEnumerator.Current;
					return (ReportingBookFolderRoleSettingHistory)((DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion

		#region TimeStamp

        public ReportingBookFolderRoleSettingHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
				
			}
		}
		/// <summary>
		/// Return specific version at a certain time 
		/// </summary>
		private ReportingBookFolderRoleSettingHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingBookFolderRoleSettingHistory member = null;
            ReportingBookFolderRoleSettingHistoriesEnumerator Enumerator = this.GetEnumerator();
			while (Enumerator.MoveNext())
			{
				member = Enumerator.Current;
				if (member != null)
				{
					// Only an exact DateTime match returns a version; a time that falls between
					// two stamps gives null.
					if (member.StampTime.Equals(TimeStamp))
					{
						return member;
					}
				}
			}
			return null;
		}

        public ReportingBookFolderRoleSettingHistory GetHistoryByVersion(int Version)
        {
            ReportingBookFolderRoleSettingHistory member = null;
            ReportingBookFolderRoleSettingHistoriesEnumerator Enumerator = this.GetEnumerator();
            while (Enumerator.MoveNext())
            {
                member = Enumerator.Current;
                // Unlike Contains, this scans every member and compares StampVersion directly,
                // returning null when none matches.
                if (member.StampVersion == Version)
                {
                    return member;
                }
            }
            return null;
        }

        protected internal ReportingBookFolderRoleSettingHistory CreateMember(DataRow dr)
        {
            // Each member gets the root and parent, and its stamp fields come from the row; a null
            // factory result is passed back and skipped by GetMembers.
            ReportingBookFolderRoleSettingHistory history = m_Root.Factory.CreateReportingBookFolderRoleSettingHistory(this.m_Root, this.m_Parent);
            if (history != null)
            {
                history.RefreshStamp(dr);
            }
            return history;
        }

		#endregion
	}

}
