using AlnoLix.Tools;
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
    #region ReportingBookFolderRolePermissionHistories collection
    // ***********************************************************
    /// <summary>
    /// Holds a collection of 'ReportingBookFolderRolePermissionHistory'
    /// </summary>
    public class ReportingBookFolderRolePermissionHistories : DictionaryBase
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
        internal ReportingBookFolderRolePermissionHistories()
        {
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

				ReportingBookFolderRolePermissionHistory obj;

				foreach(DataRow dr in table.Rows)
				{
                	// A factory that returns null makes that row be skipped.
                	obj = CreateMember(dr);
					if(obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch(Exception ex)
			{
				// Any failure is passed on to the caller, and members added before it stay in the
				// collection.
				throw( ex );
			}
		}
		#endregion
		#region AddMemberToCollection
		// *****************************************************
		/// <summary>
		/// Adds a new ReportingBookFolderRolePermissionHistory to the internal
		/// DictionaryBase collection
		/// </summary>
		/// <param name="Obj">ReportingBookFolderRolePermissionHistory to add</param>
		internal void AddMemberToCollection(ReportingBookFolderRolePermissionHistory Obj)
		{
			// The key is StampVersion, so a second entry with the same version throws
			// ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion

        #region Indexers
        /// <summary>
        /// ReportingBookFolderRolePermissionHistories access by index (numeric search from beginning)
        /// </summary>
        /// <param name="Index">index</param>
        public ReportingBookFolderRolePermissionHistory this[int index]
        {
            get
            {
                // Counts through the Hashtable enumeration order, which does not have to match
                // version order; a negative or too-large index returns null.
                int i = -1;
                foreach(ReportingBookFolderRolePermissionHistory obj in m_diction.Values)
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
        private ReportingBookFolderRolePermissionHistoriesEnumerator GetEnumerator()
        {
            return new ReportingBookFolderRolePermissionHistoriesEnumerator(base.GetEnumerator());
        }
        #endregion
        #region Indexers
        /// <summary>
        /// ReportingBookFolderRolePermissionHistories access by stampdate
        /// </summary>
        /// <param name="Index">StampDate as DateTime</param>
        public ReportingBookFolderRolePermissionHistory this[DateTime Index]
        {
            get
            {
                // Match is on exact DateTime equality, ticks included; no match returns null.
                return TimeStamp(Index);
            }
        }
        #endregion

	    #region TimeStamp
        private ReportingBookFolderRolePermissionHistory TimeStamp(DateTime TimeStamp)
	    {
		    ReportingBookFolderRolePermissionHistory TempObject=null;
		    
			foreach( ReportingBookFolderRolePermissionHistory obj in m_diction.Values )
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
        public ReportingBookFolderRolePermissionHistory GetHistoryByVersion(int Version)
        {
            ReportingBookFolderRolePermissionHistory TempObject = null;


            
            foreach( ReportingBookFolderRolePermissionHistory obj in m_diction.Values )
            {
                TempObject = obj;

                // Scans all values in turn; returns null when no entry has this version.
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
        public class ReportingBookFolderRolePermissionHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;
			
            /// <summary>Constructor</summary>
            public ReportingBookFolderRolePermissionHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            
            /// <summary>Get next enumerator</summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            
            /// <summary>Get next one in the list</summary>
            public ReportingBookFolderRolePermissionHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Each base element is a DictionaryEntry whose Value is the stored history
                    // object.
                    return (ReportingBookFolderRolePermissionHistory) (((DictionaryEntry)(current)).Value);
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
		/// Create a new member of type ReportingBookFolderRolePermissionHistory from the root database
		/// </summary>
		/// <param name="dr">Datarow from a dbTable</param>
		/// <returns>ReportingBookFolderRolePermissionHistory</returns>
		protected internal ReportingBookFolderRolePermissionHistory CreateMember(DataRow dr)
		{
			// Built through the root factory for this parent, then its stamp fields come from the
			// row.
			ReportingBookFolderRolePermissionHistory obj = m_Root.Factory.CreateReportingBookFolderRolePermissionHistory(m_Root, m_Parent);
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
