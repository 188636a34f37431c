using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Kollektion med historiska versioner av DatabaseProviderTypeHistory
	/// </summary>
    public class DatabaseProviderTypeHistories : DictionaryBase
    {
        #region Private Data

        /// <summary>
        /// This is the same instance seen through its IDictionary interface. The constructor
        /// assigns it, and all lookups and adds go through it.
        /// </summary>
        IDictionary m_diction;
        Root m_Root;
        DataObjectBase m_Parent;
        #endregion

        #region Contruction
        internal DatabaseProviderTypeHistories()
        {
            m_diction = this;
        }
        #endregion

		#region Public methods
		/// <summary>
		/// Kolla om elementet finns i kollektionen
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		public bool Contains(long key)
		{
			// Keys are the StampVersion values that AddMemberToCollection uses.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);

		}
		public void Clear()
		{
		}
		#endregion

        #region Public properties
        #endregion

        #region Private properties
        #endregion

        #region Internal collection methods
        /// <summary>
        /// A null Parent keeps whatever parent was already stored. The collection is then filled
        /// from the database.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
                m_Parent = Parent;
            
            InitializeCollection();
        }
		/// <summary>
		/// Laddar alla element i kollektionen
		/// </summary>
		/// <returns></returns>
        protected virtual bool InitializeCollection()
        {
			bool ok = false;
            // Members load only while the collection is empty. Calling Init again does not reload
            // the rows, and it never adds a version twice, which the dictionary would reject.
            if (Count == 0)
			{
				GetMembers();
				ok = true;
			}
			return ok;

        }
        #endregion

        #region Collection private methods
        // Gets the supported members for the collection.
        // It is here the distiction is done to decide which members are to be included.
        private void GetMembers()
        {
	        try
	        {
				// The parent's identification is sent as an upper-case string together with its
				// object type.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				
				foreach(DataRow dr in dt.Rows) 
				{
					// The factory may return null. Such rows are skipped.
					DatabaseProviderTypeHistory Obj = CreateMember(dr);
                    if (Obj != null) 
                        AddMemberToCollection(Obj);
				}
	        }
	        catch(Exception e)
	        {	       
		        throw e;
	        }
        }
        #endregion

        #region Public collection methods
        #endregion

        #region Public collection properties
        #endregion

        #region Collection protected methods
        #endregion

        #region Data Access

        /// <summary>
        /// Sätter ett nytt element i kollektionen med elementets version som nyckel
        /// </summary>
        /// <param name="Obj"></param>
        internal void AddMemberToCollection(DatabaseProviderTypeHistory Obj)
        {
			// The version is the key. Two rows with the same StampVersion make Add throw an
			// ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
        }
        
        #region public Indexer methods
        /// <summary>
        /// Tar fram det element som sitter på index
        /// </summary>
        public DatabaseProviderTypeHistory this[int index]
        {
			    get
			    {
                    // The position counts entries in the order the dictionary enumerates them.
                    // That order is neither insertion order nor version order. Each lookup walks
                    // from the start, and an index out of range returns null.
                    int i =-1;
                    DatabaseProviderTypeHistory Obj = null;
                    DatabaseProviderTypeHistoriesEnumerator enumerator = GetEnumerator();
                    while(enumerator.MoveNext()) 
                    {
                        i = i+1;
                        Obj = enumerator.Current;
                        if(i == index)
                            return Obj;
                    }
                    return null;
			    }
        }

    /// <summary>
    /// Enumerator för kollektionen DatabaseProviderTypeHistories
    /// </summary>
    public class DatabaseProviderTypeHistoriesEnumerator
    {
        IEnumerator baseEnumerator;

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="baseEnum"></param>
        public DatabaseProviderTypeHistoriesEnumerator(IEnumerator baseEnum)
        {
           baseEnumerator = baseEnum;
        }

        /// <summary>
        /// Hoppar till nästa element
        /// </summary>
        /// <returns></returns>
        public bool MoveNext()
        {
           return baseEnumerator.MoveNext();
        }

        /// <summary>
        /// Tar fram det element som variabeln pekar på
        /// </summary>
        public DatabaseProviderTypeHistory Current
        {
            get
            {
                object obj = baseEnumerator.Current;
                // The base enumerator yields DictionaryEntry pairs. The history object is the
                // value.
                DictionaryEntry dict = (DictionaryEntry)obj;
                return (DatabaseProviderTypeHistory)dict.Value;
           }
        }
        /// <summary>
        /// Pekar på första elementet i kollektionen som ska loopas igenom
        /// </summary>
        public void Reset()
        {
            baseEnumerator.Reset();
        }
    }
    /// <summary>
    /// Hämtar en uppsättning element i kollektionen.
    /// </summary>
    /// <returns>DatabaseProviderTypeHistoriesEnumerator</returns>
    private DatabaseProviderTypeHistoriesEnumerator GetEnumerator()
    {
        return new DatabaseProviderTypeHistoriesEnumerator(base.GetEnumerator());
    }
		/// <summary>
		/// Gets the object by the specified timestamp
		/// </summary>
		public DatabaseProviderTypeHistory this[DateTime Index] 
        {
			get
			{
				// The match is exact DateTime equality, so the ticks must match as well. When
				// nothing matches, the result is null.
				return TimeStamp(Index);
			}
		}
        #endregion
        #region public methods
		/// <summary>
		/// Gets the object by the specified timestamp
		/// </summary>
		/// <param name="TimeStamp"></param>
		/// <returns>DatabaseProviderTypeHistory</returns>
		private DatabaseProviderTypeHistory TimeStamp(DateTime TimeStamp)
		{
			DatabaseProviderTypeHistory Obj = null;
			DatabaseProviderTypeHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext()) 
			{
				Obj = enumerator.Current;
				if(Obj != null) 
				{
					if(Obj.StampTime.Equals(TimeStamp))
					{
						return Obj;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Provides access to the property with the specified version.
		/// </summary>
		/// <param name="Version">Index for the element.</param>
		/// <returns>DatabaseProviderTypeHistory</returns>
		public DatabaseProviderTypeHistory GetHistoryByVersion(int Version)
		{
			DatabaseProviderTypeHistory Obj = null;

			DatabaseProviderTypeHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext()) 
			{
				Obj = enumerator.Current;
				// No null check is needed here because only non-null objects are ever added.
				if(Obj.StampVersion == Version)
				{
					return Obj;
				}
			}
			return null;
		}
        #endregion

        #endregion
        #region Internal data access

        /// <summary>
        /// Creates DatabaseProviderTypeHistory object and loads it from the specified datarow.
        /// </summary>
        /// <param name="dr"></param>
        /// <returns></returns>
        protected internal DatabaseProviderTypeHistory CreateMember(DataRow dr)
        {
			// RefreshStamp fills the new object from the row. It runs only when the factory
			// produced an object.
			DatabaseProviderTypeHistory Obj = m_Root.Factory.CreateDatabaseProviderTypeHistory(m_Root, m_Parent);
            if(Obj != null) 
                Obj.RefreshStamp(dr);			
			return Obj;
        }
        #endregion
    }
}
