using AlnoLix.Tools;
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
    #region ApplicationReportHistories collection
    // ***********************************************************
    /// <summary>
    /// Holds a collection of 'ApplicationReportHistory'
    /// </summary>
    public class ApplicationReportHistories : DictionaryBase
    {

        #region Private Members
        private IDictionary m_diction = null;
        private Root m_Root;
        private DataObjectBase m_Parent;
        #endregion

        #region Constructor
        /// <summary>
        /// Init must run before any lookup because Root and parent are unset until then.
        /// </summary>
        internal ApplicationReportHistories()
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
		    // Keys are the StampVersion values added in AddMemberToCollection.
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
            // A null parent leaves any earlier parent in place.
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
            // Loads only into an empty collection, so calling Init twice does not add duplicate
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
				// Rows are selected by the parent's object type and upper-case identification
				// string; m_Parent must be set.
				DataTable table = m_Root.Data.SelectHistoryIDs( m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				ApplicationReportHistory obj;

				foreach(DataRow dr in table.Rows)
				{
                	// Rows for which the factory returns null are skipped.
                	obj = CreateMember(dr);
					if(obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch(Exception ex)
			{
				// Failures go to the caller, and members already added stay in the collection.
				throw( ex );
			}
		}
		#endregion
		#region AddMemberToCollection
		// *****************************************************
		/// <summary>
		/// Adds a new ApplicationReportHistory to the internal
		/// DictionaryBase collection
		/// </summary>
		/// <param name="Obj">ApplicationReportHistory to add</param>
		internal void AddMemberToCollection(ApplicationReportHistory Obj)
		{
			// A duplicate StampVersion throws ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion

        #region Indexers
        /// <summary>
        /// ApplicationReportHistories access by index (numeric search from beginning)
        /// </summary>
        /// <param name="Index">index</param>
        public ApplicationReportHistory this[int index]
        {
            get
            {
                // Position follows Hashtable enumeration order, not version order; an out-of-range
                // index returns null.
                int i = -1;
                foreach(ApplicationReportHistory obj in m_diction.Values)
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
        private ApplicationReportHistoriesEnumerator GetEnumerator()
        {
            return new ApplicationReportHistoriesEnumerator(base.GetEnumerator());
        }
        #endregion
        #region Indexers
        /// <summary>
        /// ApplicationReportHistories access by stampdate
        /// </summary>
        /// <param name="Index">StampDate as DateTime</param>
        public ApplicationReportHistory this[DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }
        #endregion

	    #region TimeStamp
        private ApplicationReportHistory TimeStamp(DateTime TimeStamp)
	    {
		    ApplicationReportHistory TempObject=null;
		    
			foreach( ApplicationReportHistory obj in m_diction.Values )
		    {
				TempObject= obj;
			    if (TempObject !=null)
			    {
				    // Exact DateTime equality; the first match in enumeration order wins.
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
        public ApplicationReportHistory GetHistoryByVersion(int Version)
        {
            ApplicationReportHistory TempObject = null;


            
            foreach( ApplicationReportHistory obj in m_diction.Values )
            {
                TempObject = obj;

                // Linear scan over all entries; null when the version is absent.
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
        public class ApplicationReportHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;
			
            /// <summary>Constructor</summary>
            public ApplicationReportHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            
            /// <summary>Get next enumerator</summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            
            /// <summary>Get next one in the list</summary>
            public ApplicationReportHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Unwraps the DictionaryEntry to its stored value.
                    return (ApplicationReportHistory) (((DictionaryEntry)(current)).Value);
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
		/// Create a new member of type ApplicationReportHistory from the root database
		/// </summary>
		/// <param name="dr">Datarow from a dbTable</param>
		/// <returns>ApplicationReportHistory</returns>
		protected internal ApplicationReportHistory CreateMember(DataRow dr)
		{
			// The factory builds the object for this root and parent; the row then supplies its
			// stamp fields.
			ApplicationReportHistory obj = m_Root.Factory.CreateApplicationReportHistory(m_Root, m_Parent);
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
