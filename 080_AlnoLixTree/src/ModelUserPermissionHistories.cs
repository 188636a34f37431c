using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree {
	///**************************************************************************
	/// <summary>
	///   History Collection class for the <see cref="ModelUserPermission"/> class.
	/// </summary>
	/// <list type="table">
	///	  <listheader>
	///	     <term></term>
	/// 	  <description></description>
	///	  </listheader>
	///   <item>
	///     <term>File</term>
	/// 	<description>ModelUserPermissionHistories.cs</description>
	///   </item>
	///   <item>
	///     <term>Classes</term>
	/// 	<description>ModelUserPermissionHistories, ModelUserPermissionHistories.ModelUserPermissionHistoriesEnumerator</description>
	///   </item>
	///   <item>
	///     <term>Base class</term>
	/// 	<description><see cref="DictionaryBase"/></description>
	///   </item>
	/// </list>
	///*************************************************************************/
	public class ModelUserPermissionHistories : DictionaryBase
	{
		///*********************************************************************
		/// <summary>
		///   Empty constructor, for a new instance of the ModelUserPermissionHistories class
		/// </summary>
		///*********************************************************************		
		internal ModelUserPermissionHistories()
		{
			// The collection is its own dictionary store, keyed by stamp version.
			m_diction = this;
		}		

    /// <summary>
    /// The containing dictionary
    /// </summary>
    private IDictionary m_diction;
    /// <summary>
    /// Reference to the Root object
    /// </summary>
    private Root m_Root;
    /// <summary>
    /// Reference to the Parent object
    /// </summary>
    private DataObjectBase m_Parent;

    /// <summary>
    /// Check if a history version is in the collection
    /// </summary>		
		public bool Contains (long key)
    {
      // The key is boxed as a long; it matches only if StampVersion boxes to the same type.
      return m_diction.Contains(key);      
    }
    
    ///*********************************************************************
		/// <summary>
		/// Does nothing; the loaded histories are kept
		/// </summary>
		///*********************************************************************
		public void Clear ()
		{
		}
    ///*********************************************************************
    /// <summary>
    /// The function implements lazy-evaluation of the expensive operation of
    /// selecting member from the database.
    /// </summary>
    /// <param name="root">Root object</param>
    /// <param name="Parent">Object whose history is loaded</param>
    ///*********************************************************************		
    public void Init (Root root, DataObjectBase Parent)
    {
      // The root must be set before loading, because GetMembers queries through it.
      m_Root         = root;
      // For parented objects, the dao belongs to the parent
      if (Parent != null)
      {
        // A null parent leaves any earlier parent in place; with no parent at all, GetMembers
        // fails on m_Parent.
        m_Parent = Parent;
      }
      // Loads only when empty, so a repeated Init on a filled collection does not query again.
      InitializeCollection ();
    }
    
    /// <summary>
    /// Loads the members if the collection is empty
    /// </summary>
    /// <returns>True if the members were loaded</returns>
    protected virtual bool InitializeCollection()
    {
      if (Count == 0)
      {
        GetMembers();
        return true;
      }
      return false;
    }
    
    ///*********************************************************************
    /// <summary>
    /// Execute the non-trivial retrieval operation in <see cref="InitializeCollection"/>
    /// </summary>
    ///*********************************************************************
    private void GetMembers()
    {
      try
      {
        // History ids are selected by the parent's object type and its upper-cased Guid text.
        DataTable dt = m_Root.Data.SelectHistoryIDs (m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
        
        foreach (DataRow dr in dt.Rows)
        {
          ModelUserPermissionHistory obj = CreateMember (dr);
          if (obj != null)
          {
            // Two rows with the same stamp version make the dictionary Add throw, which stops the
            // load partway.
            AddMemberToCollection (obj);
          }
        }
      }
      catch (Exception ex)
      {
        // Every failure propagates to the caller of Init.
        throw ex;
      }
    }
    ///*********************************************************************
    /// <summary>
    /// Add object to dictionary
    /// </summary>
    /// <returns>Return value...</returns>
    /// <remarks>
    /// </remarks>
    ///*********************************************************************
    internal void AddMemberToCollection (ModelUserPermissionHistory Obj)
    {
      // Keyed by StampVersion; a duplicate version throws ArgumentException.
      m_diction.Add (Obj.StampVersion, Obj);
    }
 		
    ///*********************************************************************
    /// <summary>
    /// Indexer method for the collection.
    /// </summary>
    /// <returns>Retrieved object from the enumerator</returns>
    /// <remarks>Slow but should not be used very much.
    /// </remarks>
    ///*********************************************************************
    public ModelUserPermissionHistory this[int index]
    {
      get
      {
        // Linear search; beware of using it in for-loops and such.
        int count = -1;
        ModelUserPermissionHistory member = null;
        
        ModelUserPermissionHistoriesEnumerator enumerator = GetEnumerator();
        while (enumerator.MoveNext())
        {
          count++;
          member = enumerator.Current;
          if (count == index)
          {
            return member;
          }
        }
        // A negative or too-large index gives null.
        return null;
      }
    }
    ///*********************************************************************
    /// <summary>
    /// Provide enumeration support for the collection, overiding the base
    /// class by returning a scftype filtered enumerator.
    /// </summary>
    /// <returns>An ModelUserPermissionHistories Enumerator</returns>
    ///*********************************************************************
    private new ModelUserPermissionHistoriesEnumerator GetEnumerator ()
    {
      return new ModelUserPermissionHistoriesEnumerator(base.GetEnumerator());
    }
    ///*********************************************************************
    /// <summary>
    /// Get the history with the given time stamp
    /// </summary>
    ///*********************************************************************
    public ModelUserPermissionHistory this[DateTime Index]
    {
      get
      {
        return TimeStamp(Index);
      }
    }

    ///*********************************************************************
    /// <summary>
    /// Just look for the member among the already available ones. The list-
    /// base will not be searched!
    /// </summary>
    /// <param name="key">This parameter ... (mandatory/optional)</param>
    /// <returns>Return value...</returns>
    /// <remarks>
    /// </remarks>
    ///*********************************************************************
    private ModelUserPermissionHistory TimeStamp (DateTime TimeStamp)
    {
      ModelUserPermissionHistory obj = null;
      ModelUserPermissionHistoriesEnumerator enu = this.GetEnumerator();
      while (enu.MoveNext())
      {
        obj = enu.Current;
        if (obj != null)
        {
          // Needs an exact DateTime match, including ticks and Kind; the first match wins.
          if (obj.StampTime.Equals (TimeStamp))
          {
            return obj;
          }				  
        }
      }
      return null;
    }
    ///*********************************************************************
    /// <summary>
    /// Get the history with the given version
    /// </summary>
    /// <param name="key">This parameter ... (mandatory/optional)</param>
    /// <returns>Return value...</returns>
    /// <remarks>
    /// </remarks>
    ///*********************************************************************
    public ModelUserPermissionHistory GetHistoryByVersion(int Version)
    {
      ModelUserPermissionHistory obj = null;
      ModelUserPermissionHistoriesEnumerator enu = this.GetEnumerator();
      while (enu.MoveNext())
      {
        obj = enu.Current;
        // Compares the stored version with the int argument. There is no null check here, unlike
        // the timestamp search.
        if (obj.StampVersion == Version)
        {
          return obj;
        }				  
      }
      return null;
    }
		///*********************************************************************
		/// <summary>
		/// Factory-method for the base class.
		/// </summary>
		///*********************************************************************
		protected internal ModelUserPermissionHistory CreateMember (
		  DataRow dr)
		{
			// The factory gets the root and parent; only the stamp fields come from the row.
			ModelUserPermissionHistory child = m_Root.Factory.CreateModelUserPermissionHistory (m_Root, m_Parent);
			if (child != null)
			{
				child.RefreshStamp (dr);
		  }
			return child;
		}
		///*********************************************************************
		/// <summary>
		/// Internal class for enumeration support. Creates a instance of the
		/// ModelUserPermissionHistory class.
		/// </summary>
		///*********************************************************************
		public class ModelUserPermissionHistoriesEnumerator
		{
			///*********************************************************************
			/// <summary>
			/// Private member for the base enumerator
			/// </summary>
			///*********************************************************************
			private IEnumerator baseEnumerator;
			///*********************************************************************
			/// <summary>
			/// Constructor, an instance of the calling class is needed to set the 
			/// object as 'enumerated by'.
			/// </summary>
			///*********************************************************************
			public ModelUserPermissionHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			///*********************************************************************
			/// <summary>
			/// Provides the native enumerator method by encaposulation of the 
			/// base MoveNext()
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			///*********************************************************************
			/// <summary>
			/// Implements a type safe Current. 
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public ModelUserPermissionHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// Unwraps the DictionaryEntry value; a wrong type throws.
					return (ModelUserPermissionHistory ) ((DictionaryEntry) current).Value;
				}
			}
			///*********************************************************************
			/// <summary>
			/// Provides the native enumerator method by encaposulation of the 
			/// base Reset()
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
} // End namespace
