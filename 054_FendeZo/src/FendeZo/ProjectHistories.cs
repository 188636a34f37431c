/*
 * Holds the history entries of one data object, loaded from the database and keyed by each entry's
 * StampVersion. Init records the parent and, only while the collection is empty, asks
 * m_Root.Data.SelectHistoryIDs for rows matching the parent's object type and upper-cased ID.
 * CreateMember turns each row into a ProjectHistory. Lookups by index, time stamp or version then
 * walk the entries with the typed enumerator. Init must run before any lookup, because the query
 * needs m_Parent.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;
using System.Collections;


namespace FendeZo
{
    // collection of differnet member types for one exact version;
	[ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual), 
	Description("The history collection object for data type Project")]
    [GuidAttribute("37f2077e-5efd-4b8b-9397-04df43f72db5")]
	public class ProjectHistories : DictionaryBase
	{
        /// <summary>
        /// Wraps the dictionary's enumerator so that Current yields the stored ProjectHistory value
        /// instead of the DictionaryEntry pair.
        /// </summary>
        public class ProjectHistoriesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;
            public ProjectHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator=baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ProjectHistory Current
            {
                get
                {
                    // Reading Current before the first MoveNext, or after MoveNext has returned
                    // false, throws from the underlying hashtable enumerator.
                    object o=baseEnumerator.Current;
                    DictionaryEntry de=(DictionaryEntry) o;
                    return (ProjectHistory) de.Value;
                } 
			} 
			
            public void Reset()
            {
                baseEnumerator.Reset(); 
            }	



        }


        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

		internal ProjectHistories(Root root)
		{
			// The collection itself, seen through IDictionary, so Add and Contains go through
			// DictionaryBase's IDictionary members and its OnValidate and OnInsert hooks.
			m_diction = this;
            m_Root = root;		
		}

        
        /// <summary>
        /// true if the collection contains the requested member
        /// </summary>
        /// <param name="key"></param>
        /// <returns>true if exists</returns>
		[DispId(50000)]
		[Description("Tests if the member with the long/Key key is contained in this collection.")]
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}

        /// <summary>
        /// does nothing; the collection is not cleared
        /// </summary>
		[DispId(50001)]
        [Description("This method is empty and does nothing. It prevents from being executed.")]
		public void Clear()
		{
		}

        /// <summary>
        /// initialize the collection object. No existing child objects will be deleted.
        /// </summary>
        /// <param name="Parent"></param>
        [Description("Init the collection with the object related to the parent only")]
        [DispId(50002)]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // A null Parent keeps any parent set by an earlier call. If none was ever set,
                // GetMembers fails on m_Parent and the error surfaces as a COMTreeException.
                if (Parent != null)
                {
                    m_Parent = Parent;
                }

                InitializeCollection();
            }
            catch(Exception x)
            {
                throw new COMTreeException(x);
            }
        }


        /// <summary>
        /// create a collection object. If the collection member count is not 0, do nothing
        /// </summary>
        /// <returns>true if collection object was refreshed from db. false if object already exists </returns>
        protected virtual bool InitializeCollection()
        {
            // A query that returns no rows also leaves Count at 0, so a later Init queries the
            // database again.
            if (this.Count == 0)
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
                // Rows are selected by the parent's object type and its ID string in capitals, so
                // a Guid is matched in upper-case form.
                System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                ProjectHistory obj;

                foreach (DataRow dr in dt.Rows)
                {
                    obj = CreateMember(dr);

                    if(obj != null)
                    {
                        this.AddMemberToCollection(obj);
                    }
                }
            }
            catch (Exception x)
            {
                throw x;
            }
        }

        internal void AddMemberToCollection(ProjectHistory Obj)
        {
            // The hashtable rejects a second entry with the same StampVersion with an
            // ArgumentException. This aborts the load in GetMembers, and the rows already added
            // stay in the collection.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        [DispId(50010)]
        [Description("Returns a ProjectHistory by index. Returns null if no ProjectHistory with the given index was found.")]
        public ProjectHistory Item(int index)
        {
            // Positions follow the hashtable's enumeration order, not version or time order. An
            // index below 0, or at or past Count, yields null.
            int i = -1;
            ProjectHistory member = null;
            ProjectHistoriesEnumerator enumer = GetEnumerator();

            while (enumer.MoveNext())
            {
                i++;
                member = enumer.Current;

                if (i == index)
                {
                    return member;
                }
            }

            return null;
        }

        private ProjectHistoriesEnumerator GetEnumerator()
        {
            return new ProjectHistoriesEnumerator(base.GetEnumerator());
        }
        
        /// <summary>
        /// returns an item looking for an exact time
        /// </summary>
        /// <param name="Index">the unique stampTime</param>
        /// <returns>the item</returns>
        [DispId(50011)]
        [Description("Returns a ProjectHistory by time stamp.Returns null if no ProjectHistory with the correct timestamp was found.")]
        public ProjectHistory ItemByTime(System.DateTime Index)
        {
            return TimeStamp(Index);
        }

        private ProjectHistory TimeStamp(System.DateTime TimeStamp)
        {
            ProjectHistory member = null;
            ProjectHistoriesEnumerator enumer = GetEnumerator();

            while (enumer.MoveNext())
            {
                member = enumer.Current;

                if (member != null)
                {
                    // DateTime.Equals compares ticks only, so the requested stamp must match the
                    // stored one to the tick.
                    if (member.StampTime.Equals(TimeStamp))
                    {
                        return member;
                    }
                }
            }

            return null;
        }

        [DispId(50012)]
        [Description("Returns a ProjectHistory by version. Returns null if no ProjectHistory with the given version was found.")]
        public ProjectHistory GetHistoryByVersion(int Version)
        {
            ProjectHistory member=null;

            ProjectHistoriesEnumerator enumer=GetEnumerator();
            while (enumer.MoveNext())
            {
                member = enumer.Current;

                // Scans the entries one by one instead of looking the version up as a dictionary
                // key.
                if (member.StampVersion == Version)
                {
                    return member;
                }
            }
            return null;
        }

        protected internal ProjectHistory CreateMember(System.Data.DataRow dr)
        {
            // Each entry shares this collection's root and parent, and RefreshStamp fills its
            // stamp fields from the row.
            ProjectHistory obj = new ProjectHistory(m_Root, m_Parent);

            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }

            return obj;
        }
	}
}
