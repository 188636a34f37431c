using AlnoLix.Tools;
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
    #region ReportingBookFolderUserPermissionHistories collection
    // ***********************************************************
    /// <summary>
    /// Holds a collection of 'ReportingBookFolderUserPermissionHistory'
    /// </summary>
    public class ReportingBookFolderUserPermissionHistories : DictionaryBase
    {

        #region Private Members
        private IDictionary m_diction = null;
        private Root m_Root;
        private DataObjectBase m_Parent;
        #endregion

        #region Constructor
        /// <summary>
        /// Internal, so instances come only from this assembly; Init must run before any lookup
        /// because Root and parent are unset until then.
        /// </summary>
        internal ReportingBookFolderUserPermissionHistories()
        {
            // The class reads and writes its own DictionaryBase store through this IDictionary
            // view.
            m_diction = this;
        }
        #endregion

        #region Contains
        /// <summary>
        /// Returns true if a given member is in the collection
        /// </summary>
        /// <param name="key">unique identification</param>
        /// <returns>True if in collection</returns>
	    public bool Contains(long key)
	    {
		    // Looks up by key, and keys are the StampVersion values added in
		    // AddMemberToCollection.
		    return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
	    }
        #endregion

        #region Clear
        /// <summary>
        /// Use this method instead of the DictionaryBase.Clear which leaves track of initialization
        /// </summary>
        public new void Clear()
        {
        }
        #endregion

        #region Init
        /// <summary>
        /// Init is alled when a collection to an Root object.
        /// </summary>
        public void Init( Root root, DataObjectBase Parent )
        {
            m_Root = root;
            // A null parent leaves any earlier parent in place, so calling Init again with null
            // reuses the parent it had before.
            if( Parent != null )
			{
				m_Parent = Parent;
			}
            
            // Runs after both fields are set because GetMembers reads m_Root.Data and m_Parent.
            InitializeCollection();
        }
        #endregion

        #region InitializeCollection
        /// <summary>
        /// Initializes and fills the collection with the data from the database
        /// </summary>
        /// <returns>true or false</returns>
        protected virtual bool InitializeCollection()
        {
            // Loads only into an empty collection, so a second Init call does not add duplicate
            // versions.
            if(this.Count == 0)
            {
                GetMembers();
                return true;
            }

            return false;
        }
        #endregion
        #region GetMembers
        // ***********************************************
		/// <summary>
		/// Gets the members from the database
		/// </summary>
        private void GetMembers()
		{
			try
			{
				// Queries stamp rows by the parent's object type and its identification as an
				// upper-case string; m_Parent must be set or this throws.
				DataTable table = m_Root.Data.SelectHistoryIDs( m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				ReportingBookFolderUserPermissionHistory obj;

				foreach(DataRow dr in table.Rows)
				{
                	// Each row becomes one history object; a factory that returns null makes that
                	// row be skipped.
                	obj = CreateMember(dr);
					if(obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch(Exception ex)
			{
				// Any failure, including a duplicate version in the result, is passed on to the
				// caller, and members added before it stay in the collection.
				throw( ex );
			}
		}
		#endregion
		#region AddMemberToCollection
		// *****************************************************
		/// <summary>
		/// Adds a new ReportingBookFolderUserPermissionHistory to the internal
		/// DictionaryBase collection
		/// </summary>
		/// <param name="Obj">ReportingBookFolderUserPermissionHistory to add</param>
		internal void AddMemberToCollection(ReportingBookFolderUserPermissionHistory Obj)
		{
			// The key is StampVersion, so a second entry with the same version throws
			// ArgumentException from the underlying Hashtable.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion

        #region Indexers
        /// <summary>
        /// ReportingBookFolderUserPermissionHistories access by index (numeric search from beginning)
        /// </summary>
        /// <param name="Index">index</param>
        public ReportingBookFolderUserPermissionHistory this[int index]
        {
            get
            {
                // Counts through the Hashtable enumeration order, which does not have to match
                // version or insertion order; a negative or too-large index returns null.
                int i = -1;
                foreach(ReportingBookFolderUserPermissionHistory obj in m_diction.Values)
                {
                    i++;
                    if(i == index)
                    {
                        return obj;
                    }
                }
                return null;
            }
        }
        #endregion
        #region GetEnumerator
        /// <summary>
        /// Get a typesafe enumerator
        /// </summary>
        /// <returns>enumerator</returns>
        private ReportingBookFolderUserPermissionHistoriesEnumerator GetEnumerator()
        {
            // Wraps the base dictionary enumerator so each element is returned as the history
            // object rather than as a DictionaryEntry.
            return new ReportingBookFolderUserPermissionHistoriesEnumerator(base.GetEnumerator());
        }
        #endregion
        #region Indexers
        /// <summary>
        /// ReportingBookFolderUserPermissionHistories access by stampdate
        /// </summary>
        /// <param name="Index">StampDate as DateTime</param>
        public ReportingBookFolderUserPermissionHistory this[DateTime Index]
        {
            get
            {
                // Match is on exact DateTime equality, so a value that differs in ticks or Kind
                // finds nothing and returns null.
                return TimeStamp(Index);
            }
        }
        #endregion

	    #region TimeStamp
        private ReportingBookFolderUserPermissionHistory TimeStamp(DateTime TimeStamp)
	    {
		    ReportingBookFolderUserPermissionHistory TempObject=null;
		    
			foreach( ReportingBookFolderUserPermissionHistory obj in m_diction.Values )
		    {
				TempObject= obj;
			    if (TempObject !=null)
			    {
				    // Returns the first match in enumeration order if several entries share one
				    // StampTime.
				    if (TempObject.StampTime.Equals(TimeStamp))
				    {
					    return TempObject;
				    }
			    }
		    }
            return null;
        }
	    #endregion

        #region GetHistoryByVersion
        /// <summary>
        /// Get history by version
        /// </summary>
        /// <param name="Version">version</param>
        /// <returns>history docuemnt or null</returns>
        public ReportingBookFolderUserPermissionHistory GetHistoryByVersion(int Version)
        {
            ReportingBookFolderUserPermissionHistory TempObject = null;


            
            foreach( ReportingBookFolderUserPermissionHistory obj in m_diction.Values )
            {
                TempObject = obj;

                // Scans all values in turn instead of using the version key directly; returns null
                // when no entry has this version.
                if (TempObject.StampVersion == Version)
                {
                    return TempObject;
		        }
            }

	        return null;
        }
        #endregion

        #region Typesafe enumerator for IE use
        /// <summary>
        /// Typesafe enumerator
        /// </summary>
        public class ReportingBookFolderUserPermissionHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;
			
            /// <summary>Constructor</summary>
            public ReportingBookFolderUserPermissionHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            
            /// <summary>Get next enumerator</summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            
            /// <summary>Get next one in the list</summary>
            public ReportingBookFolderUserPermissionHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Each element of the base enumerator is a DictionaryEntry whose Value is the
                    // stored history object.
                    return (ReportingBookFolderUserPermissionHistory) (((DictionaryEntry)(current)).Value);
                }
            }
            
            /// <summary>Reset</summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion
		#region CreateMember
		// *****************************************************
		/// <summary>
		/// Create a new member of type ReportingBookFolderUserPermissionHistory from the root database
		/// </summary>
		/// <param name="dr">Datarow from a dbTable</param>
		/// <returns>ReportingBookFolderUserPermissionHistory</returns>
		protected internal ReportingBookFolderUserPermissionHistory CreateMember(DataRow dr)
		{
			// Builds the object through the root factory for this parent, then fills its stamp
			// fields from the row.
			ReportingBookFolderUserPermissionHistory obj = m_Root.Factory.CreateReportingBookFolderUserPermissionHistory(m_Root, m_Parent);
            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }
            return obj;
		}
		#endregion
    }
    #endregion	
}
