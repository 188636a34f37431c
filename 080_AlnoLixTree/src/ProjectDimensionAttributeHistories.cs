using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Present stamps of value of ProjectDimensionAttribute. It can be used to check last and precedent 
    /// changes on data.
    /// Array is indexed by time
    /// </summary>
    public class ProjectDimensionAttributeHistories : DictionaryBase
    {
        
        #region Private Fields

		/// <summary>
		/// Points at this instance itself, so every dictionary call here acts on the base
		/// DictionaryBase storage.
		/// </summary>
		private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        #endregion Private Fields

        #region Constructors

        internal ProjectDimensionAttributeHistories()
        {
            // The map is keyed by StampVersion, so two histories with the same version cannot both
            // be added.
            m_diction = this;
        }

        #endregion Constructors
		
        
        #region Public Methods

        /// <summary>
        /// Keys are int stamp versions, so a long key is looked up as the matching int key.
        /// </summary>
        public bool Contains(long key)
        {
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        /// <summary>
        /// Clears the collection
        /// </summary>
        new public void Clear()
        {
        }
        /// <summary>
        /// Get the history with the given stamp version
        /// </summary>
        public ProjectDimensionAttributeHistory GetHistoryByVersion(int Version)
        {
            ProjectDimensionAttributeHistory ret = null;
            ProjectDimensionAttributeHistoriesEnumerator myEnumerator = GetEnumerator();
            while (myEnumerator.MoveNext())
            {
                ret = myEnumerator.Current;
                // Linear scan that returns the first history with this stamp version, or null.
                if (ret.StampVersion == Version)
                {
                    return ret;
                }
            }
            return null;
        }

        #endregion Public Methods

        #region Public Properties

        /// <summary>
        /// Get the history on the index in the array - number of the instance
        /// </summary>
        public ProjectDimensionAttributeHistory this[int index]
        {
            // Position follows the dictionary's enumeration order, not time or version order. An
            // out-of-range index returns null.
            get
            {
                int i = -1;
                ProjectDimensionAttributeHistory dob = null;
                ProjectDimensionAttributeHistoriesEnumerator myEnumerator = GetEnumerator();
                while (myEnumerator.MoveNext())
                {
                    i++;
                    dob = myEnumerator.Current;
                    if (i == index)
                    {
                        return dob;
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// Get the history on index Timestamp
        /// </summary>
        public ProjectDimensionAttributeHistory this[DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }

        #endregion Public Properties
		
        #region Private Methods
        
        private ProjectDimensionAttributeHistory TimeStamp(DateTime TimeStamp)
        {
            ProjectDimensionAttributeHistory ret = null;
            ProjectDimensionAttributeHistoriesEnumerator myEnumerator = GetEnumerator();
            while (myEnumerator.MoveNext())
            {
                ret = myEnumerator.Current;
                if (ret != null)
                {
                    // Requires an exact DateTime match. A moment between two stamps finds nothing
                    // and returns null.
                    if (ret.StampTime.Equals(TimeStamp))
                    {
                        return ret;
                    }
                }
            }
            return null;
        }

        #endregion Private Methods
		
		#region Routines for Collection Initialization

        /// <summary>
        /// A null Parent keeps any previously set parent. Loading then needs m_Parent to be set, or
        /// it fails.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }
        /// <summary>
		/// Routine to initialize collection on the given criteria
		/// </summary>
        /// <returns>true - if the object was initialized</returns>
        protected virtual bool InitializeCollection()
        {
            // Loads only when the collection is empty, so repeated Init calls do not reload or
            // duplicate entries.
            if (base.Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }
        void GetMembers()
        {
            try
            {
                // The parent identifier is passed upper-cased as a string to select the history
                // rows.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    ProjectDimensionAttributeHistory member = CreateMember(dr);
                    if (member != null)
                    {
                        AddMemberToCollection(member);
                    }
                }
            }
            catch (Exception ex)
            {
                // Rethrowing with "throw ex" replaces the original stack trace.
                throw ex;
            }
        }

		#endregion Routines for Collection Initialization
        #region Enumerator

        private ProjectDimensionAttributeHistoriesEnumerator GetEnumerator()
        {
            return new ProjectDimensionAttributeHistoriesEnumerator(((DictionaryBase)this).GetEnumerator());
        }

        internal void AddMemberToCollection(ProjectDimensionAttributeHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// This clas is used to to enumerate items in 
		///NETAlnoLix.Tree.ProjectDimensionAttributeHistories
        /// </summary>
        public class ProjectDimensionAttributeHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            /// <summary>
            /// Used to instantiate instance of ProjectDimensionAttributeHistoriesEnumerator
            /// </summary>
            public ProjectDimensionAttributeHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            /// <summary>
            /// Move to next item in ProjectDimensionAttributeHistories
            /// </summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            /// <summary>
            /// Gets the ProjectDimensionAttributeHistory
            /// </summary>
            public ProjectDimensionAttributeHistory Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (ProjectDimensionAttributeHistory)((DictionaryEntry)obj).Value;
                }
            }
            /// <summary>
            /// Resets the enumerator
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }

        protected internal ProjectDimensionAttributeHistory CreateMember(DataRow dr)
        {
            ProjectDimensionAttributeHistory dh = m_Root.Factory.CreateProjectDimensionAttributeHistory(m_Root, m_Parent);
            // A null from the factory is passed through, and GetMembers skips it.
            if (dh != null)
                dh.RefreshStamp(dr);
            return dh;
        }

        #endregion Enumerator
    }
}
