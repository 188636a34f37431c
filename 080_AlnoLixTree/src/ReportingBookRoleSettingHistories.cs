/*
 * Holds the stored history versions of one parent object in DictionaryBase's inner dictionary,
 * keyed by each entry's StampVersion. Init must come first, because loading needs the root and
 * parent it sets. Loading happens only while the collection is empty. It queries the parent's
 * history ids and turns each row into a ReportingBookRoleSettingHistory through the factory.
 * Lookups by position, timestamp or version all scan the entries in dictionary order.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Collections;
using AlnoLix.Tools;

namespace AlnoLix.Tree 
{
    public class ReportingBookRoleSettingHistories : DictionaryBase
    {
        /// <summary>
        /// Collection of ReportingBookRoleSettingHistory classes
        /// </summary>
		private IDictionary m_diction;

        private Root m_Root;
        private DataObjectBase m_Parent;

        internal ReportingBookRoleSettingHistories()
        {
            m_diction = Dictionary;
        }


        /// <summary>
        /// The range check keeps the int cast from wrapping. For example, 4294967296 would become 0
        /// and could match version 0, but instead returns false.
        /// </summary>
        public bool Contains(long key) 
        {
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        } 

        /// <summary>
        /// The method is allowed for application extension.
        /// </summary>
        public void Clear() 
        {
        }

        /// <summary>
        /// A null Parent keeps any parent set earlier. Calling Init again does not reload once
        /// entries exist.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
                m_Parent = Parent;
            InitializeCollection();
        }
        
        /// <summary>
        /// Initializes collection with the history versions
        /// </summary>
        protected virtual bool InitializeCollection() 
        {
            if (Count == 0) {
                GetMembers();
                return true;
            }
            return false;
        }


        private void GetMembers()
        {            
        	try 
			{
                // The parent's id is passed as an upper-case string.
                DataTable dtblSwapPartitions = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                
                foreach (DataRow row in dtblSwapPartitions.Rows) {
                    ReportingBookRoleSettingHistory item = CreateMember(row);
                    if (item != null) {
                        AddMemberToCollection(item);
                    }
                }                
			}
			catch (Exception Ex) {
        		throw Ex;
			}
        } 

        
        internal void AddMemberToCollection(ReportingBookRoleSettingHistory Obj) 
        {
            // DictionaryBase throws ArgumentException on a duplicate key. Two rows with the same
            // StampVersion therefore stop the load.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Positions follow the enumeration order of the inner hashtable, which is not guaranteed
        /// to be version order. A negative or too-large index returns null.
        /// </summary>
        public ReportingBookRoleSettingHistory this[int index] 
        {
            get 
            {
                int root = -1;
                ReportingBookRoleSettingHistory member = null;
                ReportingBookRoleSettingHistoriesEnumerator enumerator = GetEnumerator();
                while(enumerator.MoveNext()) {
                    root++;
                    member = enumerator.Current;
                    if (root == index) return member;
                }
                return null;
            }
        }       

        private ReportingBookRoleSettingHistoriesEnumerator GetEnumerator()
        {
            return new ReportingBookRoleSettingHistoriesEnumerator(base.GetEnumerator());
        }


        public ReportingBookRoleSettingHistory this[DateTime Index] 
        {
            get 
            {
                return TimeStamp(Index);
            }
        } 

        /// <summary>
        /// Matches only on exact DateTime equality and returns the first entry found.
        /// </summary>
        private ReportingBookRoleSettingHistory TimeStamp(DateTime TimeStamp)
        {
            ReportingBookRoleSettingHistory sdoHistory = null;
            ReportingBookRoleSettingHistoriesEnumerator enumerator = GetEnumerator();
            while(enumerator.MoveNext()) {
                sdoHistory = enumerator.Current;
                if (sdoHistory != null) {
                    if (sdoHistory.StampTime.Equals(TimeStamp)) {
                        return sdoHistory;
                    }
                }
            }
            
            //Such history version was not found
            return null;
        }

        /// <summary>
        /// Scans by value even though entries are keyed by version, and returns null when nothing
        /// matches.
        /// </summary>
        public ReportingBookRoleSettingHistory GetHistoryByVersion (int Version)
        {
            ReportingBookRoleSettingHistory item = null;
            ReportingBookRoleSettingHistoriesEnumerator enumerator = GetEnumerator();
            while(enumerator.MoveNext()) 
            {
                item = enumerator.Current;
                if (item.StampVersion == Version) {
                    return item;
                }
            }
            return null;
        }

        
        /// <summary>
        /// The factory is given the root and parent, and RefreshStamp then fills the entry from the
        /// row. A null from the factory is passed back, and GetMembers skips it.
        /// </summary>
        protected internal ReportingBookRoleSettingHistory CreateMember(DataRow dr) 
        {
            ReportingBookRoleSettingHistory item = 
                m_Root.Factory.CreateReportingBookRoleSettingHistory(m_Root, m_Parent);
            if (item != null) {
                item.RefreshStamp(dr);
            }
            return item;
        }



        
		/// <summary>
		/// DictionaryBase's enumerator yields DictionaryEntry items, so Current unwraps each Value.
		/// </summary>
		public class ReportingBookRoleSettingHistoriesEnumerator
		{			
			private IEnumerator baseEnumerator;
			
			public ReportingBookRoleSettingHistoriesEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingBookRoleSettingHistory Current 
			{
				get 
				{
					DictionaryEntry de = (DictionaryEntry)baseEnumerator.Current;
					return (ReportingBookRoleSettingHistory)de.Value;
				}
			}

			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}

    }
}
