using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Class representing a child collection of the parent DataObjectBase.
    /// DataCollectionBase inherits from DictionaryBase.
    /// Use CollectionBase if integers are to be used as an Index
    /// in a collection and DictionaryBase if objects are to be used as an Index.
    /// </summary>
    public class ApplicationBookingStoreUserSettingHistories: DictionaryBase
    {
        /// <summary>
        /// Set once in the constructor to this instance, so members are added and looked up through
        /// the IDictionary view of the DictionaryBase.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
    
        /// <summary>
        /// Internal constructor; the collection is created by the library and then populated by
        /// Init.
        /// </summary>
        internal ApplicationBookingStoreUserSettingHistories()
        {
            m_diction = this;
        }

        /// public functionality

        public bool Contains(long key)
        {
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        /// <summary>
        /// Hides DictionaryBase.Clear with an empty body, so calling Clear on this type leaves
        /// every loaded history in place.
        /// </summary>
        public void Clear()
        {
        }

        /// <summary>
        /// A null Parent keeps the previous parent, and GetMembers needs a parent, so the first
        /// Init must pass one.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
                m_Parent = Parent;
            InitializeCollection();
        }

        /// <summary>
        /// Avoid re-initializing a child collection
        /// </summary>
        protected virtual bool InitializeCollection()
        {
            // Loads from the database only while the collection is empty; a second Init on a
            // filled collection returns false and reloads nothing.
            if (Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }

    	/// <summary>
    	/// Call SelectHistoryIDs and create collection of histories for object's type and identification
    	/// </summary>
        private void GetMembers()
        {
            try
            {
                // Histories are looked up by the parent's object type and its ID written in upper
                // case.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                foreach (DataRow dr in dt.Rows)
                {
					ApplicationBookingStoreUserSettingHistory member = CreateMember(dr);
                    // A row for which the factory returns null is skipped rather than added.
                    if (member != null)
                    {
                        AddMemberToCollection(member);
                    }
                }
            }
            catch (Exception ex)
            {
                // Rethrowing with "throw ex" resets the stack trace to this method.
                throw ex;
            }
        }

		internal void AddMemberToCollection(ApplicationBookingStoreUserSettingHistory Obj)
    	{
			// Keyed by StampVersion, so two rows with the same version make Add throw
			// ArgumentException and stop the load.
			m_diction.Add(Obj.StampVersion, Obj);
    	}

		/// <summary>
		/// the Item property is the default, public accessor for the collection
		/// thereby supporting the syntax: a = objectbase.Collection[index]
		/// Enumerates the collection and gets an object based on the Index
		/// </summary>

		public ApplicationBookingStoreUserSettingHistory this[ int index ]
		{
			// Position follows the hash order of the dictionary, not the version order; an index
			// that is negative or past the end returns null.
			get
			{
				int		i = -1;
				ApplicationBookingStoreUserSettingHistory tmp = null;
				ApplicationBookingStoreUserSettingHistoriesEnumerator enu = GetEnumerator();
				while(enu.MoveNext())
				{
					i++;
					tmp = enu.Current;
					if (i == index)
						return tmp;
				}
				return null;
			}
		}
		
        /// <summary>
        /// Returns an enumerator based on BaseEnumerator
        /// Type safe implementation of BaseEnumerator - non-generic
        /// performance is same as by returning BaseEnumerator
        /// </summary>
        /// <returns></returns>
        private ApplicationBookingStoreUserSettingHistoriesEnumerator GetEnumerator()
        {
            return new ApplicationBookingStoreUserSettingHistoriesEnumerator(base.GetEnumerator());
        }

        public ApplicationBookingStoreUserSettingHistory this[ DateTime Index]
        {
            get
            {
                // Returns the first history whose StampTime equals the given value exactly, or
                // null.
                return TimeStamp(Index);
            }
        }

        private ApplicationBookingStoreUserSettingHistory TimeStamp(DateTime TimeStamp)
        {
            ApplicationBookingStoreUserSettingHistory tmp = null;
            ApplicationBookingStoreUserSettingHistoriesEnumerator enu = this.GetEnumerator();
            while (enu.MoveNext())
            {
                tmp = enu.Current;
                if (tmp != null) 
                    if(tmp.StampTime.Equals(TimeStamp))
                        return tmp;
            }
		
            return null;
        }

        /// <summary>
        /// Looks for the version by scanning every entry, although the dictionary key is the same
        /// StampVersion.
        /// </summary>
        public ApplicationBookingStoreUserSettingHistory GetHistoryByVersion(int Version)
        {
            ApplicationBookingStoreUserSettingHistory tmp = null;
            ApplicationBookingStoreUserSettingHistoriesEnumerator enu = this.GetEnumerator();
            while(enu.MoveNext())
            {
                tmp = enu.Current;
                if(tmp.StampVersion == Version)
                    return tmp;
            }
            return null;
        }

        // By making the method protected, the client can't create a Member.
        protected internal ApplicationBookingStoreUserSettingHistory CreateMember(DataRow dr)
        {
            // The factory result may be null; only a non-null history gets its stamp read from the
            // row.
            ApplicationBookingStoreUserSettingHistory tmp = m_Root.Factory.CreateApplicationBookingStoreUserSettingHistory(m_Root, m_Parent);
            if (tmp != null)
                tmp.RefreshStamp(dr);

            return tmp;
        }

        /// <summary>
        /// This class is used to iterate through the dictionary's contents.
        /// </summary>
        public class ApplicationBookingStoreUserSettingHistoriesEnumerator
        {
            IEnumerator baseEnumerator;

            /// <summary>
            /// Initialize the enumerator
            /// </summary>
            /// <param name="baseEnum"></param>
            public ApplicationBookingStoreUserSettingHistoriesEnumerator(IEnumerator baseEnum) 
            {
                baseEnumerator = baseEnum;
            }
            /// <summary>
            /// MoveNext() advances to the next element in the collection. Returns TRUE until
            /// at end of collection. When successful, use Current to get the item.
            /// </summary>
            public bool MoveNext() 
            {
                return baseEnumerator.MoveNext();
            }
            /// <summary>
            /// Current returns the current item Value, cast as a ApplicationBookingStoreUserSettingHistory
            /// The baseEnumerator Current returns DictionaryEntry, so we get the Value
            /// field and cast it to the correct object type.
            /// </summary>
            public ApplicationBookingStoreUserSettingHistory Current 
            {
                get 
                {
                    // DictionaryBase yields DictionaryEntry items; the stored value is the history
                    // object.
                    DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
                    return (ApplicationBookingStoreUserSettingHistory)entry.Value;
                }
            }
            /// <summary>
            /// Reset() returns enumerator to initial position.
            /// </summary>
            public void Reset() 
            {
                baseEnumerator.Reset();
            }
        }

    }
}
